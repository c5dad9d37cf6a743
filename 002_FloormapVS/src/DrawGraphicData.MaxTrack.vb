' Builds the tank floor images by painting layers onto off-screen bitmaps and keeping clones of
' them in Common.CommonAtt. Plate rectangles come from GraphicsData.DrawData and defect losses
' come from TankData.Tank, both indexed in parallel by row, plate and track or transverse strip.
' MaxTrackDrawing colours each strip by its largest defect loss, and DrawMaxTrack places that
' result between the plate fill and the outline, annular, text and north layers. DrawControlVAC
' and DrawControlLayout build related images under DrawingLock and store them in VACBMP and
' LAYOUTBMP.
Imports System.Math
Imports System.Drawing.Drawing2D
Partial Public Class DrawGraphicData
    Implements IDisposable

    ''' <summary>
    ''' Composes the max-loss track image, stores it in MAXTRACKBMP and shows it in Ctrl. Nothing is
    ''' drawn unless LoadFlag is set.
    ''' </summary>
    Public Sub DrawMaxTrack(Ctrl As PictureBox)
        Ctrl.Cursor = Cursors.WaitCursor
        Dim fill As New FillGraphicData
        Dim gData As New GraphicsData
        Dim Col As New ColourClass
        Dim gr As Graphics = Ctrl.CreateGraphics
        If Common.CommonAtt.LoadFlag = True Then
            Dim img As New Bitmap(Ctrl.Width, Ctrl.Height)
            Dim gra As Graphics = Graphics.FromImage(img)
            Dim tempimg As New Bitmap(Ctrl.Width, Ctrl.Height)
            Dim WpBMP = New Bitmap(Ctrl.Width, Ctrl.Height)
            Dim gXOR = Graphics.FromImage(WpBMP)
            Dim tempimg1 As Graphics = Graphics.FromImage(tempimg)
            gra.Clear(Color.White)
            gXOR.Clear(Color.White)
            ' tempimg starts as a copy of the cleared white img, so every later layer is painted
            ' over a white background.
            tempimg1.DrawImage(img, 0, 0)

            'Plates
            Call PlateDrawing(tempimg1)

            ' Track colours go on after the plate fill, so the plate references, hollow outlines,
            ' annulars and text drawn later sit on top of them.
            Call MaxTrackDrawing(tempimg1, Ctrl, True)
            Dim Count As Integer
            Dim Count1 As Integer
            ' Any exception in the reference loop ends it, so the plates after the failing one get
            ' no reference label. The flag is tested once per plate.
            Try
                Dim LengthOfRows As Integer = TankData.Tank.Row.Length - 1
                For Count = 0 To LengthOfRows
                    Dim LengthOfRows1 As Integer = TankData.Tank.Row(Count).Plates.Length - 1
                    For Count1 = 0 To LengthOfRows1
                        If Common.CommonAtt.DrawTankPlateReference Then
                            Call DrawTankPlateRefrence(tempimg1, Count, Count1)
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try

            Call PlateDrawingHollow(tempimg1, True, Common.CommonAtt.DrawTankPlateReference)
            ' This clone is taken before the annular layer and text are added, so it holds only
            ' plates, tracks, references and outlines.
            Common.CommonAtt.WithoutAnnularsBMP = CType(tempimg.Clone(), Bitmap)

            If Common.CommonAtt.AppruancesCheck = True Then
                ' The annular ring is painted on its own bitmap, WpBMP. It is merged only when
                ' there are at least 3 annular plates, so with 0 to 2 plates the layer is drawn
                ' but never shown.
                Call AnnularDrawing(Ctrl, gXOR, WpBMP, True, True, True, False, True, True, True, True)
                If TankData.Tank.Annular.NoOfPlates >= 3 Then
                    tempimg1.DrawImage(WpBMP, 0, 0)
                End If
            End If


            If Common.CommonAtt.TextCheck = True Then
                DrawCoordinateText(tempimg1)
            End If
            ' The clone is taken before tempimg is disposed, so MAXTRACKBMP stays valid.
            ' Ctrl.Image is that same shared bitmap, so the north marker drawn next ends up in
            ' MAXTRACKBMP as well.
            Common.CommonAtt.MAXTRACKBMP = CType(tempimg.Clone(), Bitmap)
            tempimg1.Dispose()
            tempimg.Dispose()

            Ctrl.Image = Common.CommonAtt.MAXTRACKBMP
            Dim gn As Graphics = Graphics.FromImage(Ctrl.Image)
            Call DrawNorth(gn, Ctrl)
            gn.Dispose()
            gra.Dispose()
            img.Dispose()
            gXOR.Dispose()
            WpBMP.Dispose()
        End If
        gr.Dispose()
    End Sub
    ''' <summary>
    ''' Paints every track and transverse strip of each plate in one colour, chosen from the largest
    ''' Loss among its defects. A maximum below MinLossThreshold, or above MaxLossThreshold while
    ''' MaxLossThreshold is not 100, falls back to Less20. For example, with thresholds 10 and 60 a
    ''' loss of 45 gives Less50 and 75 gives Less20, while with a MaxLossThreshold of 100 a loss of
    ''' 75 gives Less80.
    ''' </summary>
    Public Sub MaxTrackDrawing(gr As Graphics, ctrl As Control, DrawTrackBoarder As Boolean)
        'go thru plates' -> getLoss of each plate -> it will return what color it is 

        'Horizontal(General corrosion)
        Dim loss As Integer
        Dim lossMAXPerPlate As Integer
        Dim lenOfDefect As Integer
        Dim Row As Integer
        Dim Plate As Integer
        Dim Track As Integer
        Dim defect As Integer
        Dim NotchNo As Integer
        Dim R_PenColor As Color
        Dim SB As SolidBrush = New SolidBrush(Color.Black)
        Dim Pen As Pen = New Pen(Color.Black, 0)
        R_PenColor = New Color

        Dim Col As New ColourClass
        Dim gData As New GraphicsData
        Try
            For Row = 0 To TankData.Tank.Row.Length() - 1
                Try
                    For Plate = 0 To GraphicsData.DrawData.Row(Row).PlateArr.Length() - 1
                        ' Plates whose rectangle lies entirely outside the control are skipped.
                        ' For example, a plate with Right 0 or Top equal to ctrl.Height is not
                        ' painted.
                        If Not GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.Right <= 0 Then
                            If Not GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.Left >= ctrl.Width Then
                                If Not GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.Bottom <= 0 Then
                                    If Not GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.Top >= ctrl.Height Then
                                        Try

                                            If Not TankData.Tank.Row(Row).Plates(Plate).Track Is Nothing Then
                                                With TankData.Tank.Row(Row).Plates(Plate)
                                                    ' Track indexes TankData's Track array and
                                                    ' DrawData's TrackArr together, so both must hold
                                                    ' the same tracks in the same order.
                                                    For Track = 0 To .Track.Length() - 1

                                                        If Not .Track(Track).DefectArr Is Nothing Then
                                                            Try
                                                                lenOfDefect = .Track(Track).DefectArr.Length
                                                            Catch
                                                                lenOfDefect = 0
                                                            End Try
                                                        Else
                                                            lenOfDefect = 0
                                                        End If
                                                        ' The maximum is reset for each track so one track's
                                                        ' loss does not carry into the next. A track with no
                                                        ' defects keeps 0 and so always gets Less20.
                                                        lossMAXPerPlate = 0
                                                        loss = 0
                                                        For defect = 0 To lenOfDefect - 1
                                                            Try
                                                                loss = .Track(Track).DefectArr(defect).Loss
                                                                If loss > lossMAXPerPlate Then
                                                                    lossMAXPerPlate = loss
                                                                End If
                                                            Catch ex As Exception

                                                            End Try
                                                        Next

                                                        If lossMAXPerPlate >= Common.CommonAtt.MinLossThreshold Then
                                                            If lossMAXPerPlate <= Common.CommonAtt.MaxLossThreshold Or Common.CommonAtt.MaxLossThreshold = 100 Then
                                                                ' Each bucket's upper bound is exclusive: a loss of
                                                                ' 20 gives Less30, 89 gives Less90, and 90 or more
                                                                ' gives Less100.
                                                                Select Case lossMAXPerPlate
                                                                    Case Is < 20
                                                                        R_PenColor = Col.Colour.Less20
                                                                    Case Is < 30
                                                                        R_PenColor = Col.Colour.Less30
                                                                    Case Is < 40
                                                                        R_PenColor = Col.Colour.Less40
                                                                    Case Is < 50
                                                                        R_PenColor = Col.Colour.Less50
                                                                    Case Is < 60
                                                                        R_PenColor = Col.Colour.Less60
                                                                    Case Is < 70
                                                                        R_PenColor = Col.Colour.Less70
                                                                    Case Is < 80
                                                                        R_PenColor = Col.Colour.Less80
                                                                    Case Is < 90
                                                                        R_PenColor = Col.Colour.Less90
                                                                    Case Is >= 90
                                                                        R_PenColor = Col.Colour.Less100
                                                                End Select
                                                            Else
                                                                R_PenColor = Col.Colour.Less20
                                                            End If
                                                        Else
                                                            R_PenColor = Col.Colour.Less20
                                                        End If

                                                        'fillsb and fill
                                                        SB.Color = R_PenColor

                                                        ' Every track is filled, including one with no
                                                        ' defects, because those fall back to Less20.
                                                        gr.FillRectangle(SB, GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).Rect)
                                                        If DrawTrackBoarder Then
                                                            gr.DrawRectangle(Pen,
                                                                 GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).Rect.X,
                                                                 GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).Rect.Y,
                                                                 GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).Rect.Width,
                                                                 GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).Rect.Height)
                                                        End If

                                                        ' Notches are filled after their track so they cover
                                                        ' the track colour. An error in one track's notches
                                                        ' is swallowed, and the next track still draws.
                                                        Try
                                                            If Not GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).NotArr Is Nothing Then
                                                                For NotchNo = 0 To GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).NotArr.Length() - 1
                                                                    gr.FillRectangle(NotBrush,
                                                                                         GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).NotArr(NotchNo).NotRect)

                                                                    If DrawTrackBoarder Then
                                                                        gr.DrawRectangle(Pen,
                                                                                         GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).NotArr(NotchNo).NotRect.X,
                                                                                         GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).NotArr(NotchNo).NotRect.Y,
                                                                                         GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).NotArr(NotchNo).NotRect.Width,
                                                                                         GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).NotArr(NotchNo).NotRect.Height)
                                                                    End If
                                                                Next
                                                            End If
                                                        Catch ex As Exception
                                                        End Try
                                                    Next
                                                End With
                                            End If
                                        Catch ex As Exception
                                            ' An error anywhere in one plate's tracks ends the
                                            ' plate loop for the whole row, so the remaining
                                            ' plates in that row stay unpainted.
                                            Exit For
                                        End Try
                                    End If
                                End If
                            End If
                        End If
                    Next
                Catch ex As Exception
                    ' An error reading a row's geometry ends the first pass for all later rows,
                    ' but the transverse pass below still runs.
                    Exit For
                End Try
            Next
        Catch ex As Exception

        End Try
        Dim Trans As Integer
        ' Second pass for transverse strips. Unlike the first pass, plates are not checked against
        ' the control bounds here.
        For Row = 0 To TankData.Tank.Row.Length() - 1
            For Plate = 0 To GraphicsData.DrawData.Row(Row).PlateArr.Length() - 1
                ' Plates with no transverse geometry are skipped. A failure reading its length
                ' also skips the plate through Continue For.
                If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr Is Nothing Then

                Else
                    Dim TransLength As Integer
                    Try
                        TransLength = GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr.Length() - 1
                    Catch ex As Exception
                        Continue For
                    End Try
                    For Trans = 0 To TransLength
                        ' Unlike tracks, a strip whose DefectArr is Nothing is not filled at all,
                        ' not even with Less20. Trans must index the same strip in Transverse and
                        ' TransArr.
                        If TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr Is Nothing Then
                        Else
                            Try
                                lenOfDefect = (TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr.Length)
                            Catch
                                lenOfDefect = 0
                            End Try
                            lossMAXPerPlate = 0
                            For defect = 0 To lenOfDefect - 1
                                Try
                                    loss = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(defect).Loss
                                    If loss > lossMAXPerPlate Then
                                        lossMAXPerPlate = loss
                                    End If
                                Catch ex As Exception

                                End Try
                                R_PenColor = New Color
                                loss = 0
                            Next

                            ' Same threshold and ten-percent bucket rule as the track pass. For
                            ' example, a maximum of 35 within the thresholds gives Less40.
                            If lossMAXPerPlate >= Common.CommonAtt.MinLossThreshold Then
                                If lossMAXPerPlate <= Common.CommonAtt.MaxLossThreshold Or Common.CommonAtt.MaxLossThreshold = 100 Then
                                    Select Case lossMAXPerPlate
                                        Case Is < 20
                                            R_PenColor = Col.Colour.Less20
                                        Case Is < 30
                                            R_PenColor = Col.Colour.Less30
                                        Case Is < 40
                                            R_PenColor = Col.Colour.Less40
                                        Case Is < 50
                                            R_PenColor = Col.Colour.Less50
                                        Case Is < 60
                                            R_PenColor = Col.Colour.Less60
                                        Case Is < 70
                                            R_PenColor = Col.Colour.Less70
                                        Case Is < 80
                                            R_PenColor = Col.Colour.Less80
                                        Case Is < 90
                                            R_PenColor = Col.Colour.Less90
                                        Case Is >= 90
                                            R_PenColor = Col.Colour.Less100
                                    End Select
                                Else
                                    R_PenColor = Col.Colour.Less20
                                End If
                            Else
                                R_PenColor = Col.Colour.Less20
                            End If

                            'fillsb and fill
                            SB.Color = R_PenColor
                            gr.FillRectangle(SB, GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransRect)
                            If DrawTrackBoarder Then
                                gr.DrawRectangle(Pen, GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransRect.X, GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransRect.Y, GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransRect.Width, GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransRect.Height)
                            End If
                            ' When NotArr is Nothing, reading its length throws and the catch
                            ' skips the notches. Here the notch borders use NotPen, not the black
                            ' track pen.
                            Try


                                For NotchNo = 0 To GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).NotArr.Length() - 1
                                    gr.FillRectangle(NotBrush, GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).NotArr(NotchNo).NotRect)
                                    If DrawTrackBoarder Then
                                        gr.DrawRectangle(NotPen, GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).NotArr(NotchNo).NotRect.X, GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).NotArr(NotchNo).NotRect.Y, GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).NotArr(NotchNo).NotRect.Width, GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).NotArr(NotchNo).NotRect.Height)
                                    End If
                                Next
                            Catch
                            End Try
                        End If
                    Next
                End If

            Next
        Next

        SB.Dispose()
        Pen.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the plate and annular-ring image under DrawingLock, so it cannot overlap
    ''' DrawControlLayout. Exit Sub inside SyncLock still releases the lock. The result is only
    ''' stored in VACBMP and is not assigned to ctrl.
    ''' </summary>
    Public Sub DrawControlVAC(ctrl As PictureBox, CheckBox1 As Boolean)
        SyncLock DrawingLock
            Dim fill As New FillGraphicData
            Dim gData As New GraphicsData
            If (Common.CommonAtt.LoadFlag = False) Then Exit Sub ' Exit if no Data Loaded
            Dim BlankImage = New Bitmap(ctrl.Width, ctrl.Height)
            Dim z As Graphics = Graphics.FromImage(BlankImage)
            Dim gImage = New Bitmap(ctrl.Width, ctrl.Height)
            Dim newBit = New Bitmap(ctrl.Width, ctrl.Height)
            Dim g As Graphics = Graphics.FromImage(newBit)
            Dim gB = Graphics.FromImage(gImage)
            z.Clear(Color.White)
            g.Clear(Color.White)
            gB.DrawImage(BlankImage, 0, 0)
            Call PlateDrawing(gB)
            Call DrawCoordinateText(gB)
            ' The annular ring goes onto its own bitmap, newBit, and is merged after the outlines.
            Call AnnularRing(ctrl, g, newBit)

            ' Pixels in Aquamarine become fully transparent, so those areas of the annular layer
            ' let the plate image show through when it is merged.
            newBit.MakeTransparent(Color.Aquamarine)

            ' Show_Picture_references is switched off only while the hollow outlines are drawn,
            ' then set back, so other drawing still sees the caller's setting.
            Dim DrawTemp = Common.CommonAtt.Show_Picture_references
            Common.CommonAtt.Show_Picture_references = False
            Call PlateDrawingHollow(gB, True, Common.CommonAtt.DrawTankPlateReference)
            Common.CommonAtt.Show_Picture_references = DrawTemp

            ' The same rule as in DrawMaxTrack: the annular layer appears only with 3 or more
            ' annular plates.
            If TankData.Tank.Annular.NoOfPlates >= 3 Then
                gB.DrawImage(newBit, 0, 0)

            End If
            Try
                ' The north marker is drawn last, on top of the annular layer. If it fails, the
                ' error is swallowed and VACBMP is still stored without the marker.
                Dim gz As Graphics = Graphics.FromImage(gImage)
                Call DrawNorth(gz, ctrl)
                gz.Dispose()
                gz = Nothing
            Catch ex As Exception

            End Try
            ' The clone is taken before gImage is disposed below, so VACBMP stays usable after the
            ' method ends.
            Common.CommonAtt.VACBMP = CType(gImage.Clone(), Bitmap)
            z.Dispose()
            g.Dispose()
            gB.Dispose()
            BlankImage.Dispose()
            newBit.Dispose()
            gImage.Dispose()

        End SyncLock
    End Sub
    ''' <summary>
    ''' Builds the plate layout image under DrawingLock. HighlightSeleted is passed to PlateDrawing,
    ''' and coordinate text and layout outlines are drawn on top. The image is stored in LAYOUTBMP
    ''' and shown in ctrl.
    ''' </summary>
    Public Sub DrawControlLayout(ctrl As PictureBox, CheckBox1 As Boolean, HighlightSeleted As Boolean)
        SyncLock DrawingLock
            Dim fill As New FillGraphicData
            Dim gData As New GraphicsData
            If (Common.CommonAtt.LoadFlag = False) Then Exit Sub ' Exit if no Data Loaded
            Dim BlankImage As New Bitmap(ctrl.Width, ctrl.Height)
            Dim z As Graphics = Graphics.FromImage(BlankImage)
            Dim gImage = New Bitmap(ctrl.Width, ctrl.Height)
            Dim gB = New Bitmap(ctrl.Width, ctrl.Height)
            Dim gC As Graphics = Graphics.FromImage(gB)
            Dim g As Graphics = Graphics.FromImage(gImage)
            z.Clear(Color.White)
            gC.Clear(Color.White)
            ' g paints onto gImage. The white BlankImage drawn here is the background that
            ' PlateDrawing paints over.
            g.DrawImage(BlankImage, 0, 0)
            Call PlateDrawing(g, HighlightSeleted)
            Call DrawCoordinateText(g)
            Call PlateDrawingHollowLayout(g)

            Dim operatePlate = TankData.Tank.Annular.NoOfPlates

            Common.CommonAtt.LAYOUTBMP = CType(gImage.Clone(), Bitmap)
            ' ctrl.Image refers to the same bitmap object held in LAYOUTBMP, not to a separate
            ' copy, so later drawing on either affects both.
            ctrl.Image = Common.CommonAtt.LAYOUTBMP 'Graphical updated

            g.Dispose()
            z.Dispose()
            gC.Dispose()
            BlankImage.Dispose()
            gB.Dispose()
            gImage.Dispose() 'Dispose of newly generated gImage
            ' A full collection is forced while the lock is still held, after the temporary
            ' bitmaps and graphics have been disposed.
            System.GC.Collect()
        End SyncLock
    End Sub
    ''' <summary>
    ''' Dispose releases no fields of this instance. It only requests a full garbage collection.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose

        System.GC.Collect()

    End Sub
End Class
