' Turns annular (outer-ring) plate scan data in TankData into scaled drawing rectangles in
' GraphicsData.DrawData. FillAnnularTrackCoordinates first sizes the track and gap arrays for
' every annular plate, then lays out each track's rectangle and its gap rectangles for plates
' whose StartCorner is 2 or 3. SetupTrackAndDefects chooses the track width and defect sizes by
' machine type and writes the scaled defect sizes into the shared Common.CommonAtt settings. The
' Overlap helpers place one track at a time against a plate edge, each later track built from the
' previous track's position, so tracks must be placed in index order.
Imports System.Drawing.Text
Imports SW = MilaBex

Partial Public Class FillGraphicData
#Region "Fill Annular Track Coordinates"
    ''' <summary>
    ''' Works in two passes over the annular plates: the first sizes Annular_data, each plate's
    ''' TrackArr and each track's NotArr to match the source arrays, and the second fills the
    ''' rectangles, so the second pass can index NotArr(NotLoop) directly.
    ''' TankData.Annular_tracks.Annular must be a non-null array; when it is empty, Annular_data
    ''' keeps its earlier contents.
    ''' </summary>
    Private Sub FillAnnularTrackCoordinates()
        'This function computes the x any y start cordinates of each of the tracks.
        Dim RowLoop As Integer
        Dim TrackLoop As Integer
        Dim NotLoop As Integer
        Dim PlateStart As Integer
        ' PlateLength is reused: first the unscaled length of a gap entry (Ends - Start), then the
        ' scaled full track length, which is rounded because the variable is Integer.
        Dim PlateLength As Integer
        Dim TrackWidth As Integer

        Dim DefectLength As Double
        Dim DefectWidth As Double
        Dim ScaledTrackWidth As Double

        Dim PlateMaxLoop As Integer
        Dim TrackMaxLoop As Integer
        ' NotMaxLoop keeps its value from one track to the next, so a track with no gap list gets
        ' a NotArr sized by whatever value was set last, which is 0 until a track sets it.
        Dim NotMaxLoop As Integer

        If TankData.Annular_tracks.Annular.Length > 0 Then
            PlateMaxLoop = TankData.Annular_tracks.Annular.Length - 1
            ReDim GraphicsData.DrawData.Annular_data(PlateMaxLoop)
            For RowLoop = 0 To PlateMaxLoop
                ' With seven arguments this resolves to the annular overload; it sets TrackWidth
                ' for this plate and overwrites the shared scaled defect sizes in
                ' Common.CommonAtt.
                SetupTrackAndDefects(RowLoop, TrackWidth, DefectLength, DefectWidth, Common.CommonAtt.DefectLength, Common.CommonAtt.DefectWidth, Common.CommonAtt.Scale)
                ' A plate with no track array gets no TrackArr here and is skipped again in the
                ' second pass.
                If TankData.Annular_tracks.Annular(RowLoop).Annular_track Is Nothing = False Then
                    ' Any exception while sizing leaves the remaining tracks of this plate unsized
                    ' and moves on to the next plate.
                    Try
                        TrackMaxLoop = TankData.Annular_tracks.Annular(RowLoop).Annular_track.Length - 1
                        ReDim GraphicsData.DrawData.Annular_data(RowLoop).TrackArr(TrackMaxLoop)
                        For TrackLoop = 0 To TrackMaxLoop
                            If TankData.Annular_tracks.Annular(RowLoop).Annular_track(TrackLoop).NotsArr Is Nothing Then
                                ' No gap list: NotArr gets NotMaxLoop + 1 default entries, using
                                ' the value left by an earlier track.
                                ReDim GraphicsData.DrawData.Annular_data(RowLoop).TrackArr(TrackLoop).NotArr(NotMaxLoop)
                            Else
                                Try
                                    ' An empty gap list gives -1, which ReDim turns into an empty
                                    ' NotArr.
                                    NotMaxLoop = TankData.Annular_tracks.Annular(RowLoop).Annular_track(TrackLoop).NotsArr.Length - 1
                                Catch ex As Exception
                                    NotMaxLoop = 0
                                End Try
                                ReDim GraphicsData.DrawData.Annular_data(RowLoop).TrackArr(TrackLoop).NotArr(NotMaxLoop)
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                End If
            Next

            ' Second pass: places tracks and gaps, relying on the array sizes set by the first
            ' pass.
            For RowLoop = 0 To PlateMaxLoop
                If TankData.Annular_tracks.Annular(RowLoop).Annular_track Is Nothing = False Then
                    Try
                        TrackMaxLoop = TankData.Annular_tracks.Annular(RowLoop).Annular_track.Length - 1
                        ' Copies the shared side offset into the source plate, because
                        ' OverlapAnnularPlateBottom reads SideOffset from TankData rather than
                        ' from Common.CommonAtt.
                        TankData.Annular_tracks.Annular(RowLoop).SideOffset = Common.CommonAtt.SideOffset
                        ' TrackWidth here is the value left by the last SetupTrackAndDefects call
                        ' of the first pass; a non-zero FloormapDataWidth on this plate replaces
                        ' it, e.g. 200 at Scale 0.5 gives 100.
                        ScaledTrackWidth = TrackWidth * Common.CommonAtt.Scale

                        If TankData.Annular_tracks.Annular(RowLoop).FloormapDataWidth = 0 Then
                        Else
                            ScaledTrackWidth = TankData.Annular_tracks.Annular(RowLoop).FloormapDataWidth * Common.CommonAtt.Scale
                        End If

                        ' Only start corners 3 and 2 are laid out; any other value leaves this
                        ' plate's rectangles at their defaults. Corner 3 places gaps at negative X
                        ' from 0, corner 2 at positive X.
                        Select Case TankData.Annular_tracks.Annular(RowLoop).StartCorner
                            Case 3
                                For TrackLoop = 0 To TrackMaxLoop
                                    Try

                                        ' Entry 0 of the gap list is not drawn as a gap; its
                                        ' length (Ends - Start) becomes TrackLength and moves the
                                        ' track's left edge. A missing or empty list throws here
                                        ' and the catch treats it as zero length.
                                        Dim TrackEnd As Integer = TankData.Annular_tracks.Annular(RowLoop).Annular_track(TrackLoop).NotsArr(0).Ends
                                        PlateStart = TankData.Annular_tracks.Annular(RowLoop).Annular_track(TrackLoop).NotsArr(0).Start
                                        PlateLength = TrackEnd - PlateStart

                                    Catch ex As Exception
                                        PlateStart = 0
                                        PlateLength = 0
                                    End Try
                                    Dim TrackLength As Double
                                    TrackLength = PlateLength * Common.CommonAtt.Scale

                                    ' Worked example: Length 1000, Scale 0.5 and entry 0 from 0 to
                                    ' 200 give TrackLength 100 and PlateLength 500, so the track
                                    ' rectangle gets X = 100 and Width = 400.
                                    PlateLength = TankData.Annular_tracks.Annular(RowLoop).Annular_track(TrackLoop).Length * Common.CommonAtt.Scale

                                    Dim PlateLeft As Integer
                                    PlateLeft = 0

                                    ' The plate's bottom edge, as held in the plate rectangle of
                                    ' Annular_data, is the reference edge the tracks are stacked
                                    ' from.
                                    Dim PlateBottom As Integer = GraphicsData.DrawData.Annular_data(RowLoop).PlateRect.Bottom

                                    ' Sets the plate rectangle's X to minus the full scaled track
                                    ' length; this is rewritten for every track, so the last
                                    ' track's length is the one that remains.
                                    GraphicsData.DrawData.Annular_data(RowLoop).PlateRect.X = -PlateLength
                                    Dim TrackBottom As Integer
                                    ' TrackBottom lies (TrackLoop + 1) scaled widths above
                                    ' PlateBottom and is passed as the helper's PlateTop, its
                                    ' lower clamp limit.
                                    TrackBottom = PlateBottom - ((TrackLoop + 1) * ScaledTrackWidth)
                                    ' Passing the array element ByRef lets the helper set
                                    ' TrackArr(TrackLoop).Rect.Y in place; it builds on
                                    ' TrackArr(TrackLoop - 1).Rect.Y, so earlier tracks must
                                    ' already be placed.
                                    OverlapAnnularPlateBottom(RowLoop, GraphicsData.DrawData.Annular_data(RowLoop), TrackLoop, TrackBottom, PlateBottom, ScaledTrackWidth, Common.CommonAtt.Scale)
                                    GraphicsData.DrawData.Annular_data(RowLoop).TrackArr(TrackLoop).Rect.Width = PlateLength - TrackLength
                                    GraphicsData.DrawData.Annular_data(RowLoop).TrackArr(TrackLoop).Rect.Height = ScaledTrackWidth
                                    GraphicsData.DrawData.Annular_data(RowLoop).TrackArr(TrackLoop).Rect.X = 0.0 + TrackLength

                                    Try
                                        ' A track with no gap list has no gaps to draw, so the
                                        ' loop moves on to the next track of this plate.
                                        If TankData.Annular_tracks.Annular(RowLoop).Annular_track(TrackLoop).NotsArr Is Nothing Then Continue For
                                        NotMaxLoop = TankData.Annular_tracks.Annular(RowLoop).Annular_track(TrackLoop).NotsArr.Length - 1
                                    Catch
                                        ' Leaving the track loop here means the remaining tracks
                                        ' of this plate are not laid out.
                                        Exit For
                                    End Try
                                    ' Starts at 1 because entry 0 was used for the track extent
                                    ' above. An entry is drawn only when its 1-based TrackNumber
                                    ' matches this track; the others keep default rectangles.
                                    For NotLoop = 1 To NotMaxLoop
                                        If TankData.Annular_tracks.Annular(RowLoop).Annular_track(TrackLoop).NotsArr(NotLoop).TrackNumber = TrackLoop + 1 Then
                                            Dim NotEnd As Integer
                                            NotEnd = TankData.Annular_tracks.Annular(RowLoop).Annular_track(TrackLoop).NotsArr(NotLoop).Ends
                                            PlateStart = TankData.Annular_tracks.Annular(RowLoop).Annular_track(TrackLoop).NotsArr(NotLoop).Start
                                            PlateLength = NotEnd - PlateStart
                                            GraphicsData.DrawData.Annular_data(RowLoop).TrackArr(TrackLoop).NotArr(NotLoop).NotRect.Width = PlateLength * Common.CommonAtt.Scale
                                            GraphicsData.DrawData.Annular_data(RowLoop).TrackArr(TrackLoop).NotArr(NotLoop).NotRect.Height = ScaledTrackWidth
                                            ' Corner 3 measures gaps leftward: Start 300 and Ends
                                            ' 350 at Scale 0.5 give Width 25 and X = 0 - 150 =
                                            ' -150.
                                            GraphicsData.DrawData.Annular_data(RowLoop).TrackArr(TrackLoop).NotArr(NotLoop).NotRect.X = PlateLeft - (PlateStart * Common.CommonAtt.Scale)
                                            ' The gap shares the track's Y, which
                                            ' OverlapAnnularPlateBottom has already set for this
                                            ' track.
                                            GraphicsData.DrawData.Annular_data(RowLoop).TrackArr(TrackLoop).NotArr(NotLoop).NotRect.Y = GraphicsData.DrawData.Annular_data(RowLoop).TrackArr(TrackLoop).Rect.Y
                                        End If
                                    Next

                                Next
                            ' Corner 2 follows corner 3 but uses 0 as the reference edge, sets the
                            ' track X before placing Y, leaves PlateRect unchanged and places gaps
                            ' at positive X.
                            Case 2
                                For TrackLoop = 0 To TrackMaxLoop

                                    Try

                                        ' A missing gap list is tested directly here, giving the
                                        ' same zero length that corner 3 gets from its catch.
                                        If TankData.Annular_tracks.Annular(RowLoop).Annular_track(TrackLoop).NotsArr Is Nothing = True Then
                                            PlateStart = 0
                                            PlateLength = 0
                                        Else
                                            Dim TrackEnd As Integer = TankData.Annular_tracks.Annular(RowLoop).Annular_track(TrackLoop).NotsArr(0).Ends
                                            PlateStart = TankData.Annular_tracks.Annular(RowLoop).Annular_track(TrackLoop).NotsArr(0).Start
                                            PlateLength = TrackEnd - PlateStart
                                        End If


                                    Catch ex As Exception
                                        PlateStart = 0
                                        PlateLength = 0
                                    End Try
                                    Dim TrackLength As Double
                                    TrackLength = PlateLength * Common.CommonAtt.Scale

                                    PlateLength = TankData.Annular_tracks.Annular(RowLoop).Annular_track(TrackLoop).Length * Common.CommonAtt.Scale
                                    Dim PlateLeft As Integer
                                    Dim PlateTop As Integer
                                    PlateLeft = 0
                                    PlateTop = 0

                                    GraphicsData.DrawData.Annular_data(RowLoop).TrackArr(TrackLoop).Rect.X = TrackLength
                                    Dim TrackBottom As Integer
                                    ' With PlateTop 0, TrackBottom is negative, e.g. -250 for the
                                    ' second track at a scaled width of 125.
                                    TrackBottom = PlateTop - ((TrackLoop + 1) * ScaledTrackWidth)


                                    ' The arguments keep the corner 3 order, so TrackBottom
                                    ' becomes the helper's clamp limit and 0 its reference edge.
                                    OverlapAnnularPlateBottom(RowLoop, GraphicsData.DrawData.Annular_data(RowLoop), TrackLoop, TrackBottom, PlateTop, ScaledTrackWidth, Common.CommonAtt.Scale)
                                    GraphicsData.DrawData.Annular_data(RowLoop).TrackArr(TrackLoop).Rect.Width = PlateLength - TrackLength
                                    GraphicsData.DrawData.Annular_data(RowLoop).TrackArr(TrackLoop).Rect.Height = ScaledTrackWidth

                                    Try
                                        If TankData.Annular_tracks.Annular(RowLoop).Annular_track(TrackLoop).NotsArr Is Nothing Then Continue For
                                        NotMaxLoop = TankData.Annular_tracks.Annular(RowLoop).Annular_track(TrackLoop).NotsArr.Length - 1
                                    Catch
                                        ' As in corner 3, a failure here stops the layout of this
                                        ' plate's remaining tracks.
                                        Exit For
                                    End Try
                                    For NotLoop = 1 To NotMaxLoop
                                        If TankData.Annular_tracks.Annular(RowLoop).Annular_track(TrackLoop).NotsArr(NotLoop).TrackNumber = TrackLoop + 1 Then
                                            Dim NotEnd As Integer
                                            NotEnd = TankData.Annular_tracks.Annular(RowLoop).Annular_track(TrackLoop).NotsArr(NotLoop).Ends
                                            PlateStart = TankData.Annular_tracks.Annular(RowLoop).Annular_track(TrackLoop).NotsArr(NotLoop).Start
                                            PlateLength = NotEnd - PlateStart
                                            GraphicsData.DrawData.Annular_data(RowLoop).TrackArr(TrackLoop).NotArr(NotLoop).NotRect.Width = PlateLength * Common.CommonAtt.Scale
                                            GraphicsData.DrawData.Annular_data(RowLoop).TrackArr(TrackLoop).NotArr(NotLoop).NotRect.Height = ScaledTrackWidth
                                            ' Gaps here extend rightward from 0: Start 300 at
                                            ' Scale 0.5 gives X = 150.
                                            GraphicsData.DrawData.Annular_data(RowLoop).TrackArr(TrackLoop).NotArr(NotLoop).NotRect.X = PlateLeft + (PlateStart * Common.CommonAtt.Scale)
                                            GraphicsData.DrawData.Annular_data(RowLoop).TrackArr(TrackLoop).NotArr(NotLoop).NotRect.Y = GraphicsData.DrawData.Annular_data(RowLoop).TrackArr(TrackLoop).Rect.Y
                                        End If
                                    Next

                                Next
                        End Select
                    Catch ex As Exception

                    End Try
                End If
            Next
        End If
    End Sub

#End Region
#Region "Set data for Track, Defects, Nots"
    ''' <summary>
    ''' Floor plate version: picks track width and defect sizes by machine type for one plate.
    ''' DefectLength and DefectWidth come back unscaled, while the scaled defect sizes are written
    ''' straight into Common.CommonAtt; the ScaledDefectLength and ScaledDefectWidth parameters are
    ''' not assigned. Default machine at Scale 0.5: scaled DefectLength 7.5, scaled DefectWidth 125
    ''' / 16 = 7.8125.
    ''' </summary>
    Private Sub SetupTrackAndDefects(ByRef RowIndex As Integer, ByVal PlateIndex As Integer, ByRef TrackWidth As Integer, ByRef DefectLength As Double, ByRef DefectWidth As Double, ByRef ScaledDefectLength As Double, ByRef ScaledDefectWidth As Double, ByVal Scale As Double)
        ' Copies the shared machine type into TankData.Tank before the sizes are chosen.
        TankData.Tank.MachineUsed = Common.CommonAtt.MachineUsed
        Select Case Common.CommonAtt.MachineUsed
            Case 0      'ADAC
                TrackWidth = 250
                Common.CommonAtt.DefectLength = CDec(15 * Scale)
                ' Defect width is one sixteenth of the scaled track width, computed in Decimal.
                Common.CommonAtt.DefectWidth = CDec(TrackWidth * Scale) / 16
                DefectLength = 15
                DefectWidth = 15
            Case Common.MachineType.FM3D    'FM3D
                ' FM3D width is read per plate from Row(RowIndex).Plates(PlateIndex); 0 or less
                ' falls back to TrackWidth3D.
                TrackWidth = TankData.Tank.Row(RowIndex).Plates(PlateIndex).FloormapDataWidth
                If TrackWidth <= 0 Then
                    TrackWidth = Common.CommonAtt.TrackWidth3D
                End If
                DefectWidth = Common.CommonAtt.DefectWidthinMM_3D
                DefectLength = Common.CommonAtt.DefectLengthinMM_3D
                Common.CommonAtt.DefectLength = CDec(Common.CommonAtt.DefectLengthinMM_3D * Scale)
                ' Scaled defect width is the scaled track width divided by the channel count, e.g.
                ' width 300, Scale 0.5 and 10 channels give 15.
                Common.CommonAtt.DefectWidth = CDec(TrackWidth * Scale) / Common.CommonAtt.NumberOfChannels_3D
            ' Any machine type other than 0 and FM3D gets the same fixed sizes as type 0.
            Case Else
                TrackWidth = 250
                Common.CommonAtt.DefectLength = CDec(15 * Scale)
                Common.CommonAtt.DefectWidth = CDec(TrackWidth * Scale) / 16
                DefectLength = 15
                DefectWidth = 15
        End Select

    End Sub
    ''' <summary>
    ''' This is the outer ring version. Like the floor plate version, a FloormapDataWidth of zero
    ''' or less falls back to the shared 3D track width.
    ''' </summary>
    Private Sub SetupTrackAndDefects(ByRef AnnularIndex As Integer, ByRef TrackWidth As Integer, ByRef DefectLength As Double, ByRef DefectWidth As Double, ByRef ScaledDefectLength As Double, ByRef ScaledDefectWidth As Double, ByVal Scale As Double)
        TankData.Tank.MachineUsed = Common.CommonAtt.MachineUsed
        Select Case Common.CommonAtt.MachineUsed
            Case 0      'ADAC
                TrackWidth = 250
                Common.CommonAtt.DefectLength = CDec(15 * Scale)
                Common.CommonAtt.DefectWidth = CDec(TrackWidth * Scale) / 16
                DefectLength = 15
                DefectWidth = 15
            Case Common.MachineType.FM3D    'FM3D
                ' Reading the width from the annular plate is the only step in which this body
                ' differs from the floor plate overload.
                TrackWidth = TankData.Annular_tracks.Annular(AnnularIndex).FloormapDataWidth
                If TrackWidth <= 0 Then
                    TrackWidth = Common.CommonAtt.TrackWidth3D
                End If
                DefectWidth = Common.CommonAtt.DefectWidthinMM_3D
                DefectLength = Common.CommonAtt.DefectLengthinMM_3D
                Common.CommonAtt.DefectLength = CDec(Common.CommonAtt.DefectLengthinMM_3D * Scale)
                Common.CommonAtt.DefectWidth = CDec(TrackWidth * Scale) / Common.CommonAtt.NumberOfChannels_3D
            Case Else

                TrackWidth = 250
                Common.CommonAtt.DefectLength = CDec(15 * Scale)
                Common.CommonAtt.DefectWidth = CDec(TrackWidth * Scale) / 16
                DefectLength = 15
                DefectWidth = 15
        End Select

    End Sub

    ''' <summary>
    ''' Sets the Y of one annular track, stacking tracks in the direction of growing Y from
    ''' PlateBottom: the first from a measured Y1 or from one track width plus the side offset, each
    ''' later one from the previous track's Y. Example at Scale 0.5, scaled width 125, SideOffset
    ''' 10, PlateBottom 0: track 0 gets Y 130; with FloormapDataWidthOffset 40, track 1 gets 130 +
    ''' 125 - 10 = 245.
    ''' </summary>
    Private Sub OverlapAnnularPlateBottom(ByRef AnnularIndex As Integer, ByRef Plate As DrawStruct.Annular_track_data, ByRef TrackLoop As Integer, ByVal PlateTop As Integer, ByVal PlateBottom As Integer, ByVal ScaledTrackWidth As Double, ByVal scale As Double)

        If TrackLoop = 0 Then 'If first track
            If Common.CommonAtt.MachineUsed = 0 Then    'Adac
                ' (TrackLoop + 1) is 1 here, so the first track sits one scaled width plus the
                ' scaled side offset past PlateBottom.
                Plate.TrackArr(TrackLoop).Rect.Y = PlateBottom + ((TrackLoop + 1) * ScaledTrackWidth) + (TankData.Annular_tracks.Annular(AnnularIndex).SideOffset * scale)
            Else
                ' A non-zero Y1 places the first track directly; zero falls back to the computed
                ' position.
                If TankData.Annular_tracks.Annular(AnnularIndex).Annular_track(TrackLoop).Y1 <> 0 Then
                    Plate.TrackArr(TrackLoop).Rect.Y = PlateBottom + (TankData.Annular_tracks.Annular(AnnularIndex).Annular_track(TrackLoop).Y1 * scale)
                Else
                    Plate.TrackArr(TrackLoop).Rect.Y = PlateBottom + ((TrackLoop + 1) * ScaledTrackWidth) + (TankData.Annular_tracks.Annular(AnnularIndex).SideOffset * scale)
                End If
            End If
        Else
            If Common.CommonAtt.MachineUsed = 0 Then   ' Adac
                Plate.TrackArr(TrackLoop).Rect.Y = Plate.TrackArr(TrackLoop - 1).Rect.Y + ScaledTrackWidth
            Else

                ' A positive plate-wide FloormapDataWidthOffset takes precedence and half of it is
                ' subtracted per step; otherwise the track's own Overlap is subtracted.
                If TankData.Annular_tracks.Annular(AnnularIndex).FloormapDataWidthOffset > 0 Then
                    Plate.TrackArr(TrackLoop).Rect.Y = Plate.TrackArr(TrackLoop - 1).Rect.Y + ScaledTrackWidth - ((TankData.Annular_tracks.Annular(AnnularIndex).FloormapDataWidthOffset / 2) * scale)
                Else
                    Plate.TrackArr(TrackLoop).Rect.Y = Plate.TrackArr(TrackLoop - 1).Rect.Y + ScaledTrackWidth - (TankData.Annular_tracks.Annular(AnnularIndex).Annular_track(TrackLoop).Overlap * scale)
                End If

            End If
        End If
        ' A track that would lie before PlateTop is moved to PlateTop plus the scaled side offset.
        If Plate.TrackArr(TrackLoop).Rect.Y < PlateTop Then
            Plate.TrackArr(TrackLoop).Rect.Y = PlateTop + (TankData.Annular_tracks.Annular(AnnularIndex).SideOffset * scale)
        End If

    End Sub

    ''' <summary>
    ''' Floor plate version that stacks tracks upward from PlateBottom, with Y decreasing. On the
    ''' first track the Overlap term is multiplied by TrackLoop, which is 0, so it adds nothing.
    ''' Example at Scale 0.5, scaled width 125, SideOffset 10, PlateBottom 1000: track 0 at 870;
    ''' with Overlap 20, track 1 at 870 - 125 + 10 = 755.
    ''' </summary>
    Private Sub OverlapPlateBottom(ByRef RowIndex As Integer, ByRef PlateIndex As Integer, ByRef Plate As DrawStruct.Plate, ByRef TrackLoop As Integer, ByVal PlateTop As Integer, ByVal PlateBottom As Integer, ByVal ScaledTrackWidth As Double, ByVal scale As Double)

        If TrackLoop = 0 Then 'If first track
            If Common.CommonAtt.MachineUsed = 0 Then    'Adac
                Plate.TrackArr(TrackLoop).Rect.Y = PlateBottom - ((TrackLoop + 1) * ScaledTrackWidth) - (TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset * scale) + (TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).Overlap * TrackLoop * scale)
            Else
                ' A Y2 larger than the side offset puts the first track's top edge Y2 scaled units
                ' above PlateBottom; otherwise the default width-plus-side-offset position is
                ' used.
                If TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).Y2 > TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset Then
                    Plate.TrackArr(TrackLoop).Rect.Y = PlateBottom - (TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).Y2 * scale)
                Else
                    Plate.TrackArr(TrackLoop).Rect.Y = PlateBottom - ((TrackLoop + 1) * ScaledTrackWidth) - (TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset * scale) + (TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).Overlap * TrackLoop * scale)
                End If
            End If
        Else
            If Common.CommonAtt.MachineUsed = 0 Then   ' Adac
                Plate.TrackArr(TrackLoop).Rect.Y = Plate.TrackArr(TrackLoop - 1).Rect.Y - ScaledTrackWidth
            Else
                ' The Overlap here is scaled by Common.CommonAtt.Scale, not by the scale argument.
                Plate.TrackArr(TrackLoop).Rect.Y = Plate.TrackArr(TrackLoop - 1).Rect.Y - ScaledTrackWidth + (TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).Overlap * Common.CommonAtt.Scale)
            End If
        End If
        ' A track that would start above PlateTop is moved to PlateTop plus the scaled side
        ' offset.
        If Plate.TrackArr(TrackLoop).Rect.Y < PlateTop Then
            Plate.TrackArr(TrackLoop).Rect.Y = PlateTop + (TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset * scale)
        End If

    End Sub

    ''' <summary>
    ''' Stacks tracks downward from PlateTop, with Y increasing, each later track one scaled width
    ''' below the previous one, less its Overlap on machines other than type 0. Example at Scale
    ''' 0.5, width 125, SideOffset 10, Overlap 20, PlateTop 0, PlateBottom 300: track 0 at 5, track
    ''' 1 at 120, track 2 at 235, which the final check pulls back to 300 - 125 - 5 = 170.
    ''' </summary>
    Private Sub OverlapPlateTop(ByRef RowIndex As Integer, ByRef PlateIndex As Integer, ByRef Plate As DrawStruct.Plate, ByRef TrackLoop As Integer, ByVal PlateTop As Integer, ByVal PlateBottom As Integer, ByVal ScaledTrackWidth As Double, ByVal scale As Double)

        If TrackLoop = 0 Then 'If first track
            If Common.CommonAtt.MachineUsed = 0 Then    'Adac
                Plate.TrackArr(TrackLoop).Rect.Y = PlateTop + (TrackLoop * ScaledTrackWidth) + (TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset * scale) - (TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).Overlap * TrackLoop * scale)
            Else
                ' The smaller of Y1 and Y2 (Y2 on a tie) is the first track's measured offset,
                ' used only when it exceeds the side offset.
                If TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).Y1 < TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).Y2 Then
                    If TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).Y1 > TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset Then
                        Plate.TrackArr(TrackLoop).Rect.Y = PlateTop + (TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).Y1 * scale)
                    Else
                        Plate.TrackArr(TrackLoop).Rect.Y = PlateTop + (TrackLoop * ScaledTrackWidth) + (TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset * scale) - (TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).Overlap * TrackLoop * scale)
                    End If
                Else
                    If TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).Y2 > TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset Then
                        Plate.TrackArr(TrackLoop).Rect.Y = PlateTop + (TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).Y2 * scale)
                    Else
                        Plate.TrackArr(TrackLoop).Rect.Y = PlateTop + (TrackLoop * ScaledTrackWidth) + (TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset * scale) - (TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).Overlap * TrackLoop * scale)
                    End If
                End If
            End If
        Else
            If Common.CommonAtt.MachineUsed = 0 Then   ' Adac
                Plate.TrackArr(TrackLoop).Rect.Y = Plate.TrackArr(TrackLoop - 1).Rect.Y + ScaledTrackWidth
            Else
                Plate.TrackArr(TrackLoop).Rect.Y = Plate.TrackArr(TrackLoop - 1).Rect.Y + ScaledTrackWidth - (TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).Overlap * scale)
            End If
        End If
        ' Keeps the track's bottom edge plus the scaled side offset inside PlateBottom.
        If Plate.TrackArr(TrackLoop).Rect.Y + ScaledTrackWidth + (TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset * scale) > PlateBottom Then
            Plate.TrackArr(TrackLoop).Rect.Y = PlateBottom - ScaledTrackWidth - (TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset * scale)
        End If

    End Sub

    ''' <summary>
    ''' Lays tracks along X from PlateLeft rightward, each later track one scaled width right of the
    ''' previous one, less its Overlap on machines other than type 0. Example at Scale 0.5, width
    ''' 125, SideOffset 10, PlateLeft 0: track 0 at X 5; with Overlap 20, track 1 at 120.
    ''' </summary>
    Private Sub OverlapPlateLeft(ByRef RowIndex As Integer, ByRef PlateIndex As Integer, ByRef Plate As DrawStruct.Plate, ByRef TrackLoop As Integer, ByVal PlateLeft As Integer, ByVal PlateRight As Integer, ByVal ScaledTrackWidth As Double, ByVal scale As Double)

        If TrackLoop = 0 Then 'If first track
            If Common.CommonAtt.MachineUsed = 0 Then    'Adac
                Plate.TrackArr(TrackLoop).Rect.X = PlateLeft + (TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset * scale)
            Else
                ' The smaller of Y2 and X1 is the first track's offset, used when it is at least
                ' the side offset; smaller values fall back to the side offset.
                If TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).Y2 <= TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).X1 Then
                    If TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).Y2 >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset Then
                        Plate.TrackArr(TrackLoop).Rect.X = PlateLeft + (TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).Y2 * scale)
                    Else
                        Plate.TrackArr(TrackLoop).Rect.X = PlateLeft + (TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset * scale)
                    End If
                Else
                    If TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).X1 >= TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset Then
                        Plate.TrackArr(TrackLoop).Rect.X = PlateLeft + (TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).X1 * scale)
                    Else
                        Plate.TrackArr(TrackLoop).Rect.X = PlateLeft + (TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset * scale)
                    End If
                End If
            End If
        Else
            If Common.CommonAtt.MachineUsed = 0 Then   ' Adac
                Plate.TrackArr(TrackLoop).Rect.X = Plate.TrackArr(TrackLoop - 1).Rect.X + ScaledTrackWidth
            Else
                Plate.TrackArr(TrackLoop).Rect.X = Plate.TrackArr(TrackLoop - 1).Rect.X + ScaledTrackWidth - (TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).Overlap * scale)
            End If
        End If
        ' A track whose right edge plus the scaled side offset reaches PlateRight is pulled back
        ' to end that margin inside it; the >= also catches an exact fit.
        If Plate.TrackArr(TrackLoop).Rect.X + ScaledTrackWidth + (TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset * scale) >= PlateRight Then
            Plate.TrackArr(TrackLoop).Rect.X = PlateRight - ScaledTrackWidth - (TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset * scale)
        End If

    End Sub

    ''' <summary>
    ''' Mirror of OverlapPlateLeft: the first track's right edge sits the chosen offset in from
    ''' PlateRight, and later tracks step left by one width less their Overlap. Example at Scale
    ''' 0.5, width 125, SideOffset 10, PlateRight 1000: track 0 at X 870; with Overlap 20, track 1
    ''' at 755.
    ''' </summary>
    Private Sub OverlapPlateRight(ByRef RowIndex As Integer, ByRef PlateIndex As Integer, ByRef Plate As DrawStruct.Plate, ByRef TrackLoop As Integer, ByVal PlateLeft As Integer, ByVal PlateRight As Integer, ByVal ScaledTrackWidth As Double, ByVal scale As Double)

        If TrackLoop = 0 Then 'If first track
            If Common.CommonAtt.MachineUsed = 0 Then    'Adac
                Plate.TrackArr(TrackLoop).Rect.X = PlateRight - ScaledTrackWidth - (TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset * scale)
            Else
                ' The offset is chosen as in OverlapPlateLeft, but a measured value replaces the
                ' side offset only when strictly greater than it.
                If TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).Y2 <= TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).X1 Then
                    If TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).Y2 > TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset Then
                        Plate.TrackArr(TrackLoop).Rect.X = PlateRight - ScaledTrackWidth - (TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).Y2 * scale)
                    Else
                        Plate.TrackArr(TrackLoop).Rect.X = PlateRight - ScaledTrackWidth - (TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset * scale)
                    End If
                Else
                    If TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).X1 > TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset Then
                        Plate.TrackArr(TrackLoop).Rect.X = PlateRight - ScaledTrackWidth - (TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).X1 * scale)
                    Else
                        Plate.TrackArr(TrackLoop).Rect.X = PlateRight - ScaledTrackWidth - (TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset * scale)
                    End If
                End If
            End If
        Else
            If Common.CommonAtt.MachineUsed = 0 Then   ' Adac
                Plate.TrackArr(TrackLoop).Rect.X = Plate.TrackArr(TrackLoop - 1).Rect.X - ScaledTrackWidth
            Else
                Plate.TrackArr(TrackLoop).Rect.X = Plate.TrackArr(TrackLoop - 1).Rect.X - ScaledTrackWidth + (TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(TrackLoop).Overlap * scale)
            End If
        End If
        ' A track that would start left of PlateLeft is moved to PlateLeft plus the scaled side
        ' offset.
        If Plate.TrackArr(TrackLoop).Rect.X < PlateLeft Then
            Plate.TrackArr(TrackLoop).Rect.X = PlateLeft + (TankData.Tank.Row(RowIndex).Plates(PlateIndex).SideOffset * scale)
        End If

    End Sub

#End Region


End Class
