' Places each defect of one track on the floor map. It turns the defect's scan distance, channel
' and loss from TankData into a rectangle, stored in GraphicsData.DrawData under the same row,
' plate and track indices. The work runs in a fixed order: the channel span and cross-track offset
' come from CommonAtt and the plate's width offset, then the drawing arrays are resized, then the
' reference edges are read, and only then are rectangles written. Plate orientation, tank datum,
' scan method and, for raster scans, whether the track number is odd together select one of
' twenty-four placement blocks. TankData and CommonAtt are only read here, while GraphicsData is
' both read for its edges and written with the results.
Partial Public Class FillGraphicData

    ''' <summary>
    ''' Builds one drawable rectangle per defect of a single track. TrackDefect(idx) always
    ''' corresponds to DefectArr(idx). The plate and track rectangles must already hold their
    ''' positions, because this method only reads them. The branches below differ only in the edge
    ''' the distance is measured from, the edge the channels are counted from, and the channel step
    ''' used for each machine.
    ''' </summary>
    Private Sub FillDefectCoordinates(ByVal Row As Integer, ByVal Plate As Integer, ByVal Track As Integer, ByVal TankDatum As String, ByVal PlateOrient As String, ByVal ScanMethod As String)
        Dim DefectID As Integer
        Dim DefectWidth As Double, DefectLength As Double
        ' DefectLength is used as configured, while the width below is multiplied by the channel
        ' count, so merging more channels only grows the cross-track size. On horizontal plates
        ' DefectLength becomes each rectangle's Width and on vertical plates its Height. The left-
        ' and bottom-measured formulas also subtract it from the position, so the rectangle ends
        ' at the measured point instead of starting there.
        DefectLength = CommonAtt.DefectLength
        ' DefectWidth spans all the channels merged into one drawn defect: a per-channel width of
        ' 2 with 3 channels consumed gives 6. ChannelWidth takes the same value, so consecutive
        ' channel numbers step by one full drawn width and sit edge to edge.
        DefectWidth = CommonAtt.DefectWidth * CommonAtt.NumberOfChannelsToConsume
        Dim ChannelWidth As Double = DefectWidth
        Dim ChannelOffset As Double
        ' ChannelOffset keeps the value 0 for the rest of the method, so every X or Y term that
        ' adds or subtracts it leaves the result unchanged, and the worked numbers in the
        ' placement blocks leave it out. A formula that subtracts it twice and one that subtracts
        ' it once therefore give the same position.
        ChannelOffset = 0
        Dim TrackDistFromDatumOffst As Double
        ' Starting at minus one width cancels one channel step. In the bottom-edge formulas,
        ' BottomLeft - ChannelWidth × (Channel + 2) - TrackDistFromDatumOffst becomes Bottom -
        ' ChannelWidth × (Channel + 1). With a width of 6 and no plate offset, channel 0 then
        ' spans 94 to 100 when the bottom edge is at 100.
        TrackDistFromDatumOffst = -DefectWidth
        ' idx is the loop variable of every placement loop and indexes both DefectArr on the read
        ' side and TrackDefect on the write side. Using one index for both keeps a drawn rectangle
        ' in the slot of the defect it came from, even when earlier defects were skipped for low
        ' loss.
        Dim DefectCount As Integer, idx As Integer
        ' IniOffset may be fractional: a 25 mm offset over 10 mm per width gives 2.5, so with a
        ' drawn width of 6 the shift is 15 units, not a whole number of channel steps. When the
        ' offset is zero or negative, or MachineUsed is 0, IniOffset is never assigned and the
        ' cross-track offset stays at minus one width.
        Dim IniOffset As Double
        'Adjust the Width
        If TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset > 0 And CommonAtt.MachineUsed <> 0 Then
            ' The offset is applied only when the plate's offset is positive and MachineUsed is
            ' non-zero. The offset in millimetres becomes a count of defect widths, so 30 mm over
            ' 10 mm per width gives 3.
            IniOffset = TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset / CommonAtt.DefectWidthinMM_3D
            ' Each counted width lowers TrackDistFromDatumOffst by DefectWidth, so with width 6
            ' and 3 widths it goes from -6 to -24. Top- and left-measured formulas add this value,
            ' while bottom- and right-measured ones subtract it. Either way, every rectangle moves
            ' 18 units further toward the edge it is measured from.
            TrackDistFromDatumOffst = TrackDistFromDatumOffst - (IniOffset * DefectWidth)
        End If
        ' Distance, Channel and Loss are Integers, so any fractional value read into them is
        ' rounded on assignment, before any scaling or comparison. Because Distance is rounded
        ' before it is multiplied by Scale, positions along the scan direction lie a whole
        ' multiple of Scale from the reference edge, apart from the DefectLength some blocks
        ' subtract. At Scale 2 two defects can differ in that position only by steps of 2.
        Dim Distance As Integer, TotalDist As Double, Channel As Integer, Loss As Integer
        ' DrawWidth carries the scaled distance in every block except the horizontal bottom-right
        ' fixed scan, which computes the same product into Length. CentreY receives the top of
        ' each vertical-plate rectangle and goes straight into Rect.Y, so it is an edge, not a
        ' midpoint.
        Dim DrawWidth As Double, DrawY As Double, CentreX As Double, CentreY As Double, Length As Double
        ' A track with no scan data, or one whose length throws when read, is treated as having no
        ' defects.
        If TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr Is Nothing Then
            ' Setting the count to zero instead of leaving the method still lets both resizes
            ' below run. TrackArr for this plate is therefore grown to the full track count even
            ' when this track has nothing to draw.
            DefectCount = 0
        Else
            Try
                ' Length counts elements, so an array with upper bound 4 gives 5, and the
                ' placement loops then visit idx 0 through 4. The same count sizes TrackDefect, so
                ' the source and drawing arrays for this track end up the same length.
                DefectCount = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr.Length
            Catch
                DefectCount = 0
            End Try
        End If
        ' The upper bound is the scan data's track count, giving Track.Length + 1 slots, so Track
        ' must not exceed Track.Length. Preserve keeps the defects already placed for the other
        ' tracks of this plate.
        ReDim Preserve GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(TankData.Tank.Row(Row).Plates(Plate).Track.Length)
        ' With DefectCount 0 the upper bound is -1, which gives an empty array rather than an
        ' error, and every loop below then runs zero times. Preserve keeps earlier contents. A
        ' slot whose defect is below the loss threshold is not written here, so it keeps whatever
        ' it held before.
        ReDim Preserve GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(DefectCount - 1)
        ' These four values are single edges of the track rectangle, not corners. BottomLeft is
        ' its bottom, BottomRight its right, TopLeft its left and TopRight its top. Every
        ' placement below is measured from one of them.
        Dim BottomLeft As Double = GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).Rect.Bottom
        Dim BottomRight As Double = GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).Rect.Right
        Dim TopLeft As Double = GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).Rect.Left
        Dim TopRight As Double = GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).Rect.Top
        Dim TrackLengthInPixel As Double
        ' Along the scan direction the edges come from the whole plate, and across it from the
        ' track. Horizontal plates take left and right from the plate and keep the track's top and
        ' bottom. Vertical plates take top and bottom from the plate and keep the track's left and
        ' right. Any other orientation keeps all four from the track rectangle.
        Select Case PlateOrient
            Case "H"
                ' With a plate spanning X 50 to 500 and this track's rectangle spanning 60 to 490,
                ' BottomRight becomes 500 and TopLeft 50, so a defect's X is measured from the
                ' plate sides. The track's own top and bottom stay in BottomLeft and TopRight for
                ' stacking channels.
                BottomRight = GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.Right
                TopLeft = GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.Left
                TrackLengthInPixel = Math.Abs(TopRight - BottomLeft)
            Case "V"
                ' With a plate spanning Y 20 to 800, BottomLeft becomes 800 and TopRight 20.
                ' BottomRight and TopLeft stay at the track's right and left edges, which are the
                ' edges the vertical blocks count channels from.
                BottomLeft = GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.Bottom
                TopRight = GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.Top
                TrackLengthInPixel = Math.Abs(BottomRight - TopLeft)
        End Select
        ' On horizontal plates the distance becomes X and the channel becomes Y. On vertical
        ' plates the roles swap, and so do the rectangle's width and height. An orientation, datum
        ' or scan method not listed here writes no rectangles, even though TrackDefect has already
        ' been resized.
        Select Case PlateOrient
            ' Among horizontal datums, bottom-left and top-left run identical formulas in all
            ' three blocks. Bottom-right and top-right take the same edges in every block. They
            ' differ only where channels are counted from the bottom edge: there machine 0 steps
            ' by Channel + 2 for bottom-right and by Channel + 1 for top-right.
            Case "H"
                ' Datum and scan-method strings are matched exactly. Under the default Option
                ' Compare Binary, a lowercase "br" or a trailing space matches no case, and
                ' nothing is written for this track beyond the resize already done.
                Select Case TankDatum
                    Case "BR"
                        Select Case ScanMethod
                            ' A fixed scan ignores the track number: every track of the plate uses
                            ' the same edges. Only the track rectangle's own top and bottom
                            ' separate one track's defects from the next.
                            Case "Fixed"
                                ' Each pass overwrites Distance, Channel and Loss from
                                ' DefectArr(idx). Apart from the offsets fixed before the switch,
                                ' nothing is carried from one defect to the next, so the order of
                                ' defects in the array does not affect where any of them is drawn.
                                For idx = 0 To DefectCount - 1
                                    ' Distance is declared Integer, so this sum is rounded with
                                    ' halves going to even. A stored 10 gives 17.5 and becomes 18,
                                    ' and a stored 11 gives 18.5 and also becomes 18.
                                    Distance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Distance + 7.5 'Calling += 7.5 to place defects according to their positions
                                    ' Channel acts as a zero-based step count away from the
                                    ' reference edge. Each increase of one moves the rectangle by
                                    ' one full ChannelWidth, so channel 5 with width 6 sits 30
                                    ' units further from that edge than channel 0.
                                    Channel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Channel
                                    ' Loss only decides whether the defect is drawn; it plays no
                                    ' part in the rectangle's size or position.
                                    Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Loss
                                    ' Converts the scan distance into drawing units, so 18 at a
                                    ' Scale of 2 gives 36.
                                    Length = Distance * CommonAtt.Scale
                                    ' Only losses of 20 or more get a rectangle. The same
                                    ' threshold is written out in every branch below, so any
                                    ' change must be made in all of them.
                                    If Loss >= 20 Then
                                        ' The loss and channel are stored next to the rectangle,
                                        ' so each written TrackDefect entry carries both the
                                        ' source values and the place they were drawn.
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Loss = Loss
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Channel = Channel
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).DefectID = DefectID
                                        ' With the datum bottom-right, a fixed scan measures
                                        ' distance leftwards from the right plate edge. With the
                                        ' right edge at 500 and Length 36, X is 464, and the
                                        ' rectangle extends from there toward the right edge.
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = BottomRight - Length + ChannelOffset
                                        ' Both arms here are the same formula, so MachineUsed has
                                        ' no effect on bottom-right fixed-scan channels. The
                                        ' matching top-right block gives machine 0 its own step.
                                        If CommonAtt.MachineUsed = 0 Then
                                            ' Channels stack upwards from the track's bottom edge.
                                            ' With bottom 100, width 6 and no plate offset,
                                            ' channel 2 spans 82 to 88.
                                            DrawY = BottomLeft - (ChannelWidth * (Channel + 2)) - TrackDistFromDatumOffst
                                        Else
                                            ' With a plate width offset of 3 widths and width 6,
                                            ' TrackDistFromDatumOffst is -24. Channel 2 then moves
                                            ' from 82–88 to 100–106 and ends up below the track's
                                            ' bottom edge of 100.
                                            DrawY = BottomLeft - (ChannelWidth * (Channel + 2)) - TrackDistFromDatumOffst
                                        End If
                                        ' Rect.Y is the rectangle's top, and larger Y lies further
                                        ' down, so the rectangle spans from DrawY to DrawY plus
                                        ' the height set next.
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Y = DrawY
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = DefectLength
                                        ' A per-channel width of 0.3 with 2 channels consumed
                                        ' gives a height of 0.6 here, which the check below raises
                                        ' to 1. The channel step stays 0.6, so neighbouring
                                        ' channels then overlap by 0.4.
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = DefectWidth
                                        ' Width and height never go below 1 in any branch. A
                                        ' defect with a tiny configured length or width still
                                        ' yields a rectangle at least one unit across.
                                        If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width < 1 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = 1
                                        End If
                                        ' Only the size is clamped; X and Y stay where the
                                        ' formulas put them. A raised size therefore grows the
                                        ' rectangle away from its X and Y corner rather than
                                        ' around its centre.
                                        If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height < 1 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = 1
                                        End If
                                    End If
                                Next
                            ' For a raster scan the chosen block depends on the Track argument,
                            ' the same index used for TrackArr and DefectArr. The caller's
                            ' numbering of tracks therefore decides which ones count as odd.
                            Case "Raster"
                                ' Math.IEEERemainder gives 0 for even tracks and either 1 or -1
                                ' for odd ones. For track 3 it returns -1, because 3 / 2 = 1.5
                                ' rounds to the even 2 and 3 - 4 = -1. Testing against 0 rather
                                ' than 1 keeps tracks 3, 7, 11 in this branch. Odd and even tracks
                                ' measure distance from opposite plate edges.
                                If CInt(Math.IEEERemainder(Track, 2)) <> 0 Then
                                    ' Tracks 1, 3, 5 and so on run this loop; track 0 and the
                                    ' other even tracks run the Else loop.
                                    For idx = 0 To DefectCount - 1
                                        ' The 7.5 is added on odd and even tracks alike, so it
                                        ' always pushes the point further from whichever plate
                                        ' edge the distance is measured from: rightward from the
                                        ' left edge here, and leftward from the right edge in the
                                        ' Else loop.
                                        Distance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Distance + 7.5
                                        Channel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Channel
                                        Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Loss
                                        ' With a rounded distance of 18 and Scale 2, DrawWidth is
                                        ' 36 on both odd and even tracks; only the edge it is
                                        ' applied to changes.
                                        DrawWidth = Distance * CommonAtt.Scale
                                        ' The loss test comes after the reads, so a defect below
                                        ' the threshold still updates Distance, Channel and Loss
                                        ' but writes nothing into TrackDefect(idx).
                                        If Loss >= 20 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Loss = Loss
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Channel = Channel
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).DefectID = DefectID
                                            ' Odd tracks measure distance rightwards from the left
                                            ' plate edge, and the rectangle starts at the measured
                                            ' point.
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = TopLeft + DrawWidth - ChannelOffset - ChannelOffset
                                            If CommonAtt.MachineUsed = 0 Then
                                                ' Channels stack downwards from the track's top
                                                ' edge, stepping by Channel on MachineUsed 0 and by
                                                ' Channel + 1 on other machines. With top 10, width
                                                ' 6 and no offset, channel 0 spans 4 to 10 on
                                                ' machine 0 and 10 to 16 otherwise.
                                                DrawY = TopRight + (ChannelWidth * Channel) + TrackDistFromDatumOffst
                                            Else
                                                ' With a plate offset of 3 widths, width 6 and a
                                                ' track top of 10, TrackDistFromDatumOffst is -24,
                                                ' so channel 0 on other machines spans -8 to -2,
                                                ' entirely above the track.
                                                DrawY = TopRight + (ChannelWidth * (Channel + 1)) + TrackDistFromDatumOffst
                                            End If
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Y = DrawY
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = DefectLength
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = DefectWidth
                                            ' The minimum-size checks are repeated in every block
                                            ' rather than applied once, so a change to the minimum
                                            ' has to be made in each copy.
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = 1
                                            End If
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = 1
                                            End If
                                        End If
                                    Next
                                Else
                                    ' Even tracks, track 0 included, land here: IEEERemainder
                                    ' returns 0 for them and CInt keeps it 0.
                                    For idx = 0 To DefectCount - 1
                                        Distance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Distance + 7.5
                                        Channel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Channel
                                        Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Loss
                                        DrawWidth = Distance * CommonAtt.Scale
                                        If Loss >= 20 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Loss = Loss
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Channel = Channel
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).DefectID = DefectID
                                            ' Even tracks measure leftwards from the right plate
                                            ' edge, the same way the fixed scan does.
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = BottomRight - DrawWidth + ChannelOffset
                                            ' As in the fixed scan of this datum, the machine arms
                                            ' match, so even raster tracks and fixed scans stack
                                            ' channels on the same rows whatever MachineUsed
                                            ' holds.
                                            If CommonAtt.MachineUsed = 0 Then
                                                DrawY = BottomLeft - (ChannelWidth * (Channel + 2)) - TrackDistFromDatumOffst
                                            Else
                                                DrawY = BottomLeft - (ChannelWidth * (Channel + 2)) - TrackDistFromDatumOffst
                                            End If

                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Y = DrawY
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = DefectLength
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = DefectWidth
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = 1
                                            End If
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = 1
                                            End If
                                        End If
                                    Next
                                End If
                        End Select
                    ' With a bottom-left datum the horizontal placements mirror bottom-right along
                    ' X. The fixed scan and even raster tracks measure from the left plate edge,
                    ' and odd raster tracks from the right.
                    Case "BL"
                        Select Case ScanMethod
                            Case "Fixed"
                                For idx = 0 To DefectCount - 1
                                    Distance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Distance + 7.5
                                    Channel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Channel
                                    Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Loss
                                    DrawWidth = Distance * CommonAtt.Scale
                                    If Loss >= 20 Then
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Loss = Loss
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Channel = Channel
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).DefectID = DefectID
                                        ' With the datum bottom-left, a fixed scan measures
                                        ' distance rightwards from the left plate edge.
                                        ' DefectLength is subtracted so the rectangle ends at the
                                        ' measured point: with left 100, DrawWidth 36 and
                                        ' DefectLength 4, it spans 132 to 136.
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = TopLeft + DrawWidth - DefectLength - ChannelOffset
                                        If CommonAtt.MachineUsed = 0 Then
                                            ' Here channels are counted down from the track's top
                                            ' edge, not up from the bottom.
                                            DrawY = TopRight + (ChannelWidth * Channel) + TrackDistFromDatumOffst
                                        Else
                                            ' With top 10, width 6 and no plate offset, channel 1
                                            ' spans 16 to 22 on other machines and 10 to 16 on
                                            ' machine 0, so other machines place every channel one
                                            ' width further down.
                                            DrawY = TopRight + (ChannelWidth * (Channel + 1)) + TrackDistFromDatumOffst
                                        End If
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Y = DrawY
                                        ' Width is the full DefectLength that X already
                                        ' subtracted, which lands the rectangle's right side on
                                        ' the measured point.
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = DefectLength
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = DefectWidth
                                        If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width < 1 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = 1
                                        End If
                                        If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height < 1 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = 1
                                        End If
                                    End If
                                Next
                            Case "Raster"
                                If CInt(Math.IEEERemainder(Track, 2)) <> 0 Then
                                    For idx = 0 To DefectCount - 1
                                        Distance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Distance + 7.5
                                        Channel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Channel
                                        Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Loss
                                        DrawWidth = Distance * CommonAtt.Scale
                                        If Loss >= 20 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Loss = Loss
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Channel = Channel
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).DefectID = DefectID
                                            ' Odd tracks here measure from the right plate edge,
                                            ' the opposite of the bottom-right raster.
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = BottomRight - DrawWidth + ChannelOffset
                                            If CommonAtt.MachineUsed = 0 Then
                                                ' Channels stack upwards from the track's bottom
                                                ' edge, stepping by Channel + 1 on MachineUsed 0 and
                                                ' by Channel + 2 otherwise. With bottom 100, width 6
                                                ' and no offset, channel 0 spans 100 to 106 on
                                                ' machine 0 and 94 to 100 otherwise.
                                                DrawY = BottomLeft - (ChannelWidth * (Channel + 1)) - TrackDistFromDatumOffst
                                            Else
                                                ' With a plate offset of 3 widths and width 6,
                                                ' channel 0 on other machines moves from 94–100 to
                                                ' 112–118, below a bottom edge of 100.
                                                DrawY = BottomLeft - (ChannelWidth * (Channel + 2)) - TrackDistFromDatumOffst
                                            End If
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Y = DrawY
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = DefectLength
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = DefectWidth
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = 1
                                            End If
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = 1
                                            End If
                                        End If
                                    Next
                                Else
                                    ' Even tracks of this datum use the bottom-left fixed-scan
                                    ' formulas unchanged, so switching a plate from fixed to
                                    ' raster moves only its odd tracks.
                                    For idx = 0 To DefectCount - 1
                                        Distance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Distance + 7.5
                                        Channel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Channel
                                        Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Loss
                                        DrawWidth = Distance * CommonAtt.Scale
                                        If Loss >= 20 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Loss = Loss
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Channel = Channel
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).DefectID = DefectID
                                            ' Even tracks measure from the left plate edge, and
                                            ' the rectangle ends at the measured point as in the
                                            ' fixed scan.
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = TopLeft + DrawWidth - DefectLength - ChannelOffset
                                            If CommonAtt.MachineUsed = 0 Then
                                                ' Channel 3 with top 10, width 6 and no plate offset
                                                ' spans 22 to 28 on machine 0 and 28 to 34 on other
                                                ' machines.
                                                DrawY = TopRight + (ChannelWidth * Channel) + TrackDistFromDatumOffst
                                            Else
                                                DrawY = TopRight + (ChannelWidth * (Channel + 1)) + TrackDistFromDatumOffst
                                            End If
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Y = DrawY
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = DefectLength
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = DefectWidth
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = 1
                                            End If
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = 1
                                            End If
                                        End If
                                    Next
                                End If
                        End Select
                    ' Top-left horizontal placements repeat the bottom-left formulas in all three
                    ' blocks, so on horizontal plates moving the datum between top and bottom on
                    ' the left side changes nothing drawn.
                    Case "TL"
                        Select Case ScanMethod
                            Case "Fixed"
                                For idx = 0 To DefectCount - 1
                                    Distance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Distance + 7.5
                                    Channel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Channel
                                    Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Loss
                                    DrawWidth = Distance * CommonAtt.Scale
                                    If Loss >= 20 Then
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Loss = Loss
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Channel = Channel
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).DefectID = DefectID
                                        ' With the datum top-left, fixed-scan defects are placed
                                        ' exactly as for bottom-left.
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = TopLeft + DrawWidth - DefectLength - ChannelOffset
                                        ' With a track top of 40 and width 4, channel 0 spans 36
                                        ' to 40 on machine 0, one width above the track, and 40 to
                                        ' 44 on other machines.
                                        If CommonAtt.MachineUsed = 0 Then
                                            DrawY = TopRight + (ChannelWidth * Channel) + TrackDistFromDatumOffst
                                        Else
                                            DrawY = TopRight + (ChannelWidth * (Channel + 1)) + TrackDistFromDatumOffst
                                        End If
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Y = DrawY
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = DefectLength
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = DefectWidth
                                        If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width < 1 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = 1
                                        End If
                                        If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height < 1 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = 1
                                        End If
                                    End If
                                Next
                            Case "Raster"
                                If CInt(Math.IEEERemainder(Track, 2)) <> 0 Then
                                    For idx = 0 To DefectCount - 1
                                        Distance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Distance + 7.5
                                        Channel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Channel
                                        Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Loss
                                        DrawWidth = Distance * CommonAtt.Scale
                                        If Loss >= 20 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Loss = Loss
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Channel = Channel
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).DefectID = DefectID
                                            ' Odd tracks measure from the right plate edge, with
                                            ' channels stacked up from the track's bottom edge.
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = BottomRight - DrawWidth + ChannelOffset
                                            ' With bottom 200, width 4 and no plate offset,
                                            ' channel 0 spans 200 to 204 on machine 0, just below
                                            ' the track, and 196 to 200 on other machines.
                                            If CommonAtt.MachineUsed = 0 Then
                                                DrawY = BottomLeft - (ChannelWidth * (Channel + 1)) - TrackDistFromDatumOffst
                                            Else
                                                DrawY = BottomLeft - (ChannelWidth * (Channel + 2)) - TrackDistFromDatumOffst
                                            End If
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Y = DrawY
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = DefectLength
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = DefectWidth
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = 1
                                            End If
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = 1
                                            End If
                                        End If
                                    Next
                                Else
                                    For idx = 0 To DefectCount - 1
                                        Distance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Distance + 7.5
                                        Channel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Channel
                                        Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Loss
                                        DrawWidth = Distance * CommonAtt.Scale
                                        If Loss >= 20 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Loss = Loss
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Channel = Channel
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).DefectID = DefectID
                                            ' Even tracks measure from the left plate edge, with
                                            ' channels counted down from the track's top edge.
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = TopLeft + DrawWidth - DefectLength - ChannelOffset
                                            If CommonAtt.MachineUsed = 0 Then
                                                DrawY = TopRight + (ChannelWidth * Channel) + TrackDistFromDatumOffst
                                            Else
                                                ' With a plate offset of 2 widths and width 4,
                                                ' TrackDistFromDatumOffst is -12, so channel 0 on
                                                ' other machines starts 8 units above the track top.
                                                DrawY = TopRight + (ChannelWidth * (Channel + 1)) + TrackDistFromDatumOffst
                                            End If
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Y = DrawY
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = DefectLength
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = DefectWidth
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = 1
                                            End If
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = 1
                                            End If
                                        End If
                                    Next
                                End If
                        End Select
                    ' Take a defect at channel 0, a track bottom of 100, width 6 and machine 0.
                    ' The fixed scan of this datum draws it at 100 to 106, while the bottom-right
                    ' fixed scan draws it at 94 to 100. X is the same for both.
                    Case "TR"
                        Select Case ScanMethod
                            Case "Fixed"
                                For idx = 0 To DefectCount - 1
                                    Distance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Distance + 7.5
                                    Channel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Channel
                                    Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Loss
                                    DrawWidth = Distance * CommonAtt.Scale
                                    If Loss >= 20 Then
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Loss = Loss
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Channel = Channel
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).DefectID = DefectID
                                        ' With the datum top-right, a fixed scan measures from the
                                        ' right plate edge, with channels stacked up from the
                                        ' track's bottom edge.
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = BottomRight - DrawWidth + ChannelOffset
                                        ' With bottom 300, width 5 and no plate offset, channel 2
                                        ' spans 290 to 295 on machine 0 and 285 to 290 on other
                                        ' machines.
                                        If CommonAtt.MachineUsed = 0 Then
                                            DrawY = BottomLeft - (ChannelWidth * (Channel + 1)) - TrackDistFromDatumOffst
                                        Else
                                            DrawY = BottomLeft - (ChannelWidth * (Channel + 2)) - TrackDistFromDatumOffst
                                        End If
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Y = DrawY
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = DefectLength
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = DefectWidth
                                        If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width < 1 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = 1
                                        End If
                                        If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height < 1 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = 1
                                        End If
                                    End If
                                Next
                            Case "Raster"
                                If CInt(Math.IEEERemainder(Track, 2)) <> 0 Then
                                    For idx = 0 To DefectCount - 1
                                        Distance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Distance + 7.5
                                        Channel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Channel
                                        Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Loss
                                        DrawWidth = Distance * CommonAtt.Scale
                                        If Loss >= 20 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Loss = Loss
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Channel = Channel
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).DefectID = DefectID
                                            ' Odd tracks measure from the left plate edge, and the
                                            ' rectangle starts at the measured point.
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = TopLeft + DrawWidth - ChannelOffset
                                            If CommonAtt.MachineUsed = 0 Then
                                                DrawY = TopRight + (ChannelWidth * Channel) + TrackDistFromDatumOffst
                                            Else
                                                ' With top 10 and width 6, channel 2 spans 16 to 22
                                                ' on machine 0 and 22 to 28 on other machines, the
                                                ' same rows as bottom-right odd tracks.
                                                DrawY = TopRight + (ChannelWidth * (Channel + 1)) + TrackDistFromDatumOffst
                                            End If
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Y = DrawY
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = DefectLength
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = DefectWidth
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = 1
                                            End If
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = 1
                                            End If
                                        End If
                                    Next
                                Else
                                    For idx = 0 To DefectCount - 1
                                        Distance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Distance + 7.5
                                        Channel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Channel
                                        Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Loss
                                        DrawWidth = Distance * CommonAtt.Scale
                                        If Loss >= 20 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Loss = Loss
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Channel = Channel
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).DefectID = DefectID
                                            ' Even tracks measure from the right plate edge, with
                                            ' channels stacked up from the track's bottom edge.
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = BottomRight - DrawWidth + ChannelOffset
                                            ' Even tracks here share their formulas with the
                                            ' top-right fixed scan, so even raster tracks line up
                                            ' with a fixed scan of this datum.
                                            If CommonAtt.MachineUsed = 0 Then
                                                DrawY = BottomLeft - (ChannelWidth * (Channel + 1)) - TrackDistFromDatumOffst
                                            Else
                                                DrawY = BottomLeft - (ChannelWidth * (Channel + 2)) - TrackDistFromDatumOffst
                                            End If
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Y = DrawY
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = DefectLength
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = DefectWidth
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = 1
                                            End If
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = 1
                                            End If
                                        End If
                                    Next
                                End If
                        End Select
                End Select
            ' For vertical plates, bottom-right and bottom-left share every formula, as do
            ' top-left and top-right. Only whether the datum is at the top or the bottom changes
            ' the drawing.
            Case "V"
                Select Case TankDatum
                    Case "BR"
                        Select Case ScanMethod
                            Case "Fixed"
                                For idx = 0 To DefectCount - 1
                                    ' Vertical plates use the stored distance without adding 7.5.
                                    Distance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Distance
                                    Channel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Channel
                                    Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Loss
                                    DrawWidth = Distance * CommonAtt.Scale
                                    If Loss >= 20 Then
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Loss = Loss
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Channel = Channel
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).DefectID = DefectID
                                        ' Channels step rightwards from the track's left edge, by
                                        ' Channel on MachineUsed 0 and by Channel + 1 otherwise.
                                        ' On other machines each channel therefore sits one width
                                        ' further right.
                                        If CommonAtt.MachineUsed = 0 Then
                                            ' With a track left edge of 60, width 6 and no plate
                                            ' offset, channel 0 spans 54 to 60 on machine 0, one
                                            ' width left of the track.
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = TopLeft + (ChannelWidth * Channel) + TrackDistFromDatumOffst
                                        Else
                                            ' On other machines the same channel spans 60 to 66,
                                            ' starting at the track's left edge, and channel 1
                                            ' spans 66 to 72.
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = TopLeft + (ChannelWidth * (Channel + 1)) + TrackDistFromDatumOffst
                                        End If
                                        ' Distance runs upwards from the bottom plate edge.
                                        ' DefectLength is subtracted so the rectangle's lower end
                                        ' sits at the measured point: with bottom 800, DrawWidth
                                        ' 36 and DefectLength 4, Y is 760 and the rectangle ends
                                        ' at 764.
                                        CentreY = BottomLeft - DrawWidth - DefectLength + ChannelOffset
                                        ' Rect.Y is the rectangle's top, so the Height set below
                                        ' must be DefectLength for the lower end to fall where the
                                        ' subtraction aimed.
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Y = CentreY
                                        ' On vertical plates the channel span runs across the
                                        ' track and the defect length runs along it.
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = DefectWidth
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = DefectLength
                                        ' On vertical plates the Width check acts on the merged
                                        ' channel span and the Height check on the configured
                                        ' length, the reverse of horizontal plates.
                                        If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width < 1 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = 1
                                        End If
                                        If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height < 1 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = 1
                                        End If
                                    End If
                                Next
                            Case "Raster"
                                ' Odd tracks change both edges relative to the fixed scan, the
                                ' channel edge and the distance edge, not just one of them.
                                If CInt(Math.IEEERemainder(Track, 2)) <> 0 Then
                                    For idx = 0 To DefectCount - 1
                                        Distance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Distance
                                        Channel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Channel
                                        Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Loss
                                        DrawWidth = Distance * CommonAtt.Scale
                                        If Loss >= 20 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Loss = Loss
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Channel = Channel
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).DefectID = DefectID
                                            If CommonAtt.MachineUsed = 0 Then
                                                ' Odd tracks count channels leftwards from the
                                                ' track's right edge, stepping by Channel + 1 on
                                                ' MachineUsed 0 and by Channel + 2 otherwise.
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = BottomRight - (ChannelWidth * (Channel + 1)) - TrackDistFromDatumOffst
                                            Else
                                                ' With a right edge of 120, width 6 and no plate
                                                ' offset, channel 0 spans 114 to 120 on other
                                                ' machines, while machine 0 places it at 120 to 126.
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = BottomRight - (ChannelWidth * (Channel + 2)) - TrackDistFromDatumOffst
                                            End If
                                            ' Odd tracks measure distance downwards from the top
                                            ' plate edge, and the rectangle starts at the measured
                                            ' point.
                                            CentreY = TopRight + DrawWidth - ChannelOffset
                                            ' With a plate top of 20 and DrawWidth 40, Y is 60 and
                                            ' the rectangle extends downward to 60 plus
                                            ' DefectLength.
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Y = CentreY
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = DefectWidth
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = DefectLength
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = 1
                                            End If
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = 1
                                            End If
                                        End If
                                    Next
                                Else
                                    For idx = 0 To DefectCount - 1
                                        Distance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Distance
                                        Channel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Channel
                                        Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Loss
                                        DrawWidth = Distance * CommonAtt.Scale
                                        If Loss >= 20 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Loss = Loss
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Channel = Channel
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).DefectID = DefectID
                                            If CommonAtt.MachineUsed = 0 Then
                                                ' Even tracks use the same edges as the fixed scan:
                                                ' channels from the left, distance from the bottom.
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = TopLeft + (ChannelWidth * Channel) + TrackDistFromDatumOffst
                                            Else
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = TopLeft + (ChannelWidth * (Channel + 1)) + TrackDistFromDatumOffst
                                            End If
                                            ' With bottom 800, a stored distance of 25 at Scale 2
                                            ' and DefectLength 4, Y is 746 and the rectangle ends
                                            ' at 750.
                                            CentreY = BottomLeft - DrawWidth - DefectLength + ChannelOffset
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Y = CentreY
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = DefectWidth
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = DefectLength
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = 1
                                            End If
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = 1
                                            End If
                                        End If
                                    Next
                                End If
                        End Select
                    ' Every block for this datum repeats the bottom-right vertical blocks above
                    ' formula for formula, including the odd and even track split.
                    Case "BL"
                        Select Case ScanMethod
                            Case "Fixed"
                                For idx = 0 To DefectCount - 1
                                    Distance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Distance
                                    Channel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Channel
                                    Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Loss
                                    DrawWidth = Distance * CommonAtt.Scale
                                    If Loss >= 20 Then
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Loss = Loss
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Channel = Channel
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).DefectID = DefectID
                                        ' With the datum bottom-left, vertical fixed-scan defects
                                        ' are placed exactly as for bottom-right.
                                        If CommonAtt.MachineUsed = 0 Then
                                            ' Channel 4 with a left edge of 60, width 6 and no
                                            ' plate offset spans 78 to 84 on machine 0.
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = TopLeft + (ChannelWidth * Channel) + TrackDistFromDatumOffst
                                        Else
                                            ' On other machines channel 4 spans 84 to 90, one
                                            ' width further right.
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = TopLeft + (ChannelWidth * (Channel + 1)) + TrackDistFromDatumOffst
                                        End If
                                        ' Y does not depend on the channel, so every channel at
                                        ' one distance shares the same Y and differs only in X.
                                        ' The horizontal blocks mirror this, with X independent of
                                        ' the channel.
                                        CentreY = BottomLeft - DrawWidth - DefectLength + ChannelOffset
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Y = CentreY
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = DefectWidth
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = DefectLength
                                        If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width < 1 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = 1
                                        End If
                                        If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height < 1 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = 1
                                        End If
                                    End If
                                Next
                            Case "Raster"
                                If CInt(Math.IEEERemainder(Track, 2)) <> 0 Then
                                    For idx = 0 To DefectCount - 1
                                        Distance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Distance
                                        Channel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Channel
                                        Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Loss
                                        DrawWidth = Distance * CommonAtt.Scale
                                        If Loss >= 20 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Loss = Loss
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Channel = Channel
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).DefectID = DefectID
                                            If CommonAtt.MachineUsed = 0 Then
                                                ' Odd tracks count channels from the track's right
                                                ' edge and measure distance down from the top plate
                                                ' edge.
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = BottomRight - (ChannelWidth * (Channel + 1)) - TrackDistFromDatumOffst
                                            Else
                                                ' With a plate offset of 2 widths and width 6,
                                                ' TrackDistFromDatumOffst is -18. On other machines
                                                ' channel 0 then moves from 114–120 to 126–132 when
                                                ' the right edge is 120.
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = BottomRight - (ChannelWidth * (Channel + 2)) - TrackDistFromDatumOffst
                                            End If
                                            ' The same stored distance therefore lands DrawWidth
                                            ' below the top on odd tracks but DrawWidth plus
                                            ' DefectLength above the bottom on even tracks.
                                            CentreY = TopRight + DrawWidth - ChannelOffset
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Y = CentreY
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = DefectWidth
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = DefectLength
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = 1
                                            End If
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = 1
                                            End If
                                        End If
                                    Next
                                Else
                                    For idx = 0 To DefectCount - 1
                                        Distance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Distance
                                        Channel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Channel
                                        Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Loss
                                        DrawWidth = Distance * CommonAtt.Scale
                                        If Loss >= 20 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Loss = Loss
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Channel = Channel
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).DefectID = DefectID
                                            If CommonAtt.MachineUsed = 0 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = TopLeft + (ChannelWidth * Channel) + TrackDistFromDatumOffst
                                            Else
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = TopLeft + (ChannelWidth * (Channel + 1)) + TrackDistFromDatumOffst
                                            End If
                                            ' If DrawWidth is larger than the plate's height, Y
                                            ' ends up above the plate top, since the sum is not
                                            ' limited to the plate.
                                            CentreY = BottomLeft - DrawWidth - DefectLength + ChannelOffset

                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Y = CentreY
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = DefectWidth
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = DefectLength
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = 1
                                            End If
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = 1
                                            End If
                                        End If
                                    Next
                                End If
                        End Select
                    ' Top-datum vertical plates reverse the fixed-scan placement of bottom-datum
                    ' ones: channels are counted from the track's right edge and distance from the
                    ' plate's top.
                    Case "TL"
                        Select Case ScanMethod
                            Case "Fixed"
                                For idx = 0 To DefectCount - 1
                                    Distance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Distance
                                    Channel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Channel
                                    Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Loss
                                    DrawWidth = Distance * CommonAtt.Scale
                                    If Loss >= 20 Then
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Loss = Loss
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Channel = Channel
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).DefectID = DefectID
                                        If CommonAtt.MachineUsed = 0 Then
                                            ' With the datum top-left, a fixed scan counts
                                            ' channels leftwards from the track's right edge and
                                            ' measures distance down from the top plate edge.
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = BottomRight - (ChannelWidth * (Channel + 1)) - TrackDistFromDatumOffst
                                        Else
                                            ' With a right edge of 120, width 6 and no plate
                                            ' offset, channel 3 spans 96 to 102 on other machines
                                            ' and 102 to 108 on machine 0.
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = BottomRight - (ChannelWidth * (Channel + 2)) - TrackDistFromDatumOffst
                                        End If
                                        ' A stored distance of 15 at Scale 2 with a plate top of
                                        ' 20 gives Y 50.
                                        CentreY = TopRight + DrawWidth - ChannelOffset
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Y = CentreY
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = DefectWidth
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = DefectLength
                                        If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width < 1 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = 1
                                        End If
                                        If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height < 1 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = 1
                                        End If
                                    End If
                                Next
                            Case "Raster"
                                ' For this datum odd tracks take the left-edge, bottom-edge
                                ' placement that bottom-datum plates use for fixed scans and even
                                ' tracks.
                                If CInt(Math.IEEERemainder(Track, 2)) <> 0 Then
                                    For idx = 0 To DefectCount - 1
                                        Distance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Distance
                                        Channel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Channel
                                        Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Loss
                                        DrawWidth = Distance * CommonAtt.Scale
                                        If Loss >= 20 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Loss = Loss
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Channel = Channel
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).DefectID = DefectID
                                            If CommonAtt.MachineUsed = 0 Then
                                                ' Odd tracks count channels rightwards from the
                                                ' track's left edge and measure distance up from the
                                                ' bottom plate edge.
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = TopLeft + (ChannelWidth * Channel) + TrackDistFromDatumOffst
                                            Else
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = TopLeft + (ChannelWidth * (Channel + 1)) + TrackDistFromDatumOffst
                                            End If
                                            ' With bottom 800, DrawWidth 30 and DefectLength 5, Y
                                            ' is 765 and the rectangle ends at 770, 30 above the
                                            ' bottom edge.
                                            CentreY = BottomLeft - DrawWidth - DefectLength + ChannelOffset
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Y = CentreY
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = DefectWidth
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = DefectLength
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = 1
                                            End If
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = 1
                                            End If
                                        End If
                                    Next
                                Else
                                    For idx = 0 To DefectCount - 1
                                        Distance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Distance
                                        Channel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Channel
                                        Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Loss
                                        DrawWidth = Distance * CommonAtt.Scale
                                        If Loss >= 20 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Loss = Loss
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Channel = Channel
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).DefectID = DefectID
                                            If CommonAtt.MachineUsed = 0 Then
                                                ' Even tracks count channels from the track's right
                                                ' edge.
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = BottomRight - (ChannelWidth * (Channel + 1)) - TrackDistFromDatumOffst
                                            Else
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = BottomRight - (ChannelWidth * (Channel + 2)) - TrackDistFromDatumOffst
                                            End If
                                            ' Even and odd tracks of one plate therefore start
                                            ' their distances from opposite plate edges, top for
                                            ' even and bottom for odd.
                                            CentreY = TopRight + DrawWidth - ChannelOffset
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Y = CentreY
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = DefectWidth
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = DefectLength
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = 1
                                            End If
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = 1
                                            End If
                                        End If
                                    Next
                                End If
                        End Select
                    ' Every block for this datum repeats the top-left vertical blocks above
                    ' formula for formula.
                    Case "TR"
                        Select Case ScanMethod
                            Case "Fixed"
                                For idx = 0 To DefectCount - 1
                                    Distance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Distance
                                    Channel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Channel
                                    Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Loss
                                    DrawWidth = Distance * CommonAtt.Scale
                                    If Loss >= 20 Then
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Loss = Loss
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Channel = Channel
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).DefectID = DefectID
                                        If CommonAtt.MachineUsed = 0 Then
                                            ' With the datum top-right, vertical fixed-scan
                                            ' defects are placed exactly as for top-left.
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = BottomRight - (ChannelWidth * (Channel + 1)) - TrackDistFromDatumOffst
                                        Else
                                            ' With a plate offset of 1 width and width 6,
                                            ' TrackDistFromDatumOffst is -12, so channel 0 on
                                            ' other machines spans 120 to 126 when the right edge
                                            ' is 120.
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = BottomRight - (ChannelWidth * (Channel + 2)) - TrackDistFromDatumOffst
                                        End If
                                        ' With Scale 0, every defect of the track gets Y equal to
                                        ' the plate top, whatever its stored distance.
                                        CentreY = TopRight + DrawWidth - ChannelOffset
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Y = CentreY
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = DefectWidth
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = DefectLength
                                        If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width < 1 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = 1
                                        End If
                                        If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height < 1 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = 1
                                        End If
                                    End If
                                Next
                            Case "Raster"
                                If CInt(Math.IEEERemainder(Track, 2)) <> 0 Then
                                    For idx = 0 To DefectCount - 1
                                        Distance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Distance
                                        Channel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Channel
                                        Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Loss
                                        DrawWidth = Distance * CommonAtt.Scale
                                        If Loss >= 20 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Loss = Loss
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Channel = Channel
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).DefectID = DefectID
                                            If CommonAtt.MachineUsed = 0 Then
                                                ' Odd tracks count channels from the track's left
                                                ' edge and measure distance up from the bottom plate
                                                ' edge.
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = TopLeft + (ChannelWidth * Channel) + TrackDistFromDatumOffst
                                            Else
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = TopLeft + (ChannelWidth * (Channel + 1)) + TrackDistFromDatumOffst
                                            End If
                                            ' At a stored distance of 0 the rectangle ends exactly
                                            ' on the bottom plate edge, since Y is the bottom
                                            ' minus DefectLength.
                                            CentreY = BottomLeft - DrawWidth - DefectLength + ChannelOffset
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Y = CentreY
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = DefectWidth
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = DefectLength
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = 1
                                            End If
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = 1
                                            End If
                                        End If
                                    Next
                                Else
                                    For idx = 0 To DefectCount - 1
                                        Distance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Distance
                                        Channel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Channel
                                        Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(idx).Loss
                                        DrawWidth = Distance * CommonAtt.Scale
                                        If Loss >= 20 Then
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Loss = Loss
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Channel = Channel
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).DefectID = DefectID
                                            If CommonAtt.MachineUsed = 0 Then
                                                ' Even tracks count channels from the track's right
                                                ' edge and measure distance down from the top plate
                                                ' edge.
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = BottomRight - (ChannelWidth * (Channel + 1)) - TrackDistFromDatumOffst
                                            Else
                                                ' Channel 1 with a right edge of 120, width 6 and no
                                                ' plate offset spans 108 to 114 on other machines
                                                ' and 114 to 120 on machine 0.
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.X = BottomRight - (ChannelWidth * (Channel + 2)) - TrackDistFromDatumOffst
                                            End If
                                            ' A negative stored distance puts Y above the plate
                                            ' top by the scaled amount, since nothing here limits
                                            ' the sum.
                                            CentreY = TopRight + DrawWidth - ChannelOffset
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Y = CentreY
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = DefectWidth
                                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = DefectLength
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Width = 1
                                            End If
                                            If GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height < 1 Then
                                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TrackArr(Track).TrackDefect(idx).Rect.Height = 1
                                            End If
                                        End If
                                    Next
                                End If
                        End Select
                End Select
        End Select

    End Sub

End Class
