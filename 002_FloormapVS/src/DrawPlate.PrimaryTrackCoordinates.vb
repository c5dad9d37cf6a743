' Turns one plate's primary scan tracks into screen rectangles in SinglePlateStruct.PriPlate. It
' also places each track's clear stretches (Nots), then hands the plate edges to the
' transverse-defect fill. SetupTrackAndDefects runs first and supplies the defect length, which is
' multiplied by PriPlate.Scale to give every track's across-track thickness. Orientation, datum
' corner and scan method then pick one of sixteen layout blocks. Each block loops over the plate's
' tracks: it trims the track by NotsArr entry 0, anchors it to the datum edge, calls one of the
' Overlap routines, then sizes and places the notches. The notch loop copies the track's
' cross-axis coordinate, so the Overlap call must come first, and the transverse fill must run
' only after the loop has placed every track.
Option Explicit On
Option Strict On

Partial Public Class DrawPlate


    Inherits FillGraphicData

    ''' <summary>
    ''' Lays out the primary scan tracks of one plate in screen coordinates and writes them into
    ''' SinglePlateStruct.PriPlate. Row and Plate are 1-based, so every lookup into TankData
    ''' subtracts one. The layout follows the plate's orientation ("H" or "V"), its datum corner
    ''' ("BL", "BR", "TL", "TR") and its scan method ("Fixed" or "Raster"). Each track also gets its
    ''' clear stretches (Nots), and the transverse defects are filled in once all tracks are placed.
    ''' </summary>
    Private Sub PrimaryFillTrackCoordinates(ByVal Row As Integer, ByVal Plate As Integer)
        Dim GraphicsData As New GraphicsData
        ' Holds the last valid track index rather than the track count, so the loops run 0 To
        ' NextTrack inclusive.
        Dim NextTrack As Integer
        ' Zero-based index into both the plate's Track data and PriPlate.Track. The notch filter
        ' compares NotsArr tags against TrackNumber + 1, and the raster branches test its parity.
        Dim TrackNumber As Integer
        ' Holds the highest index in the current track's NotsArr; -1 when the array is empty.
        Dim Repeats As Integer
        Dim NextNot As Integer
        Dim Notskey As Integer
        ' Offsets along the track, in source units, of the NotsArr entry being read. They are
        ' reused for the trim entry and for every notch, and each Catch resets them to 0 so a
        ' failed lookup never leaves values from the previous track.
        Dim Ends As Integer
        ' When positions are measured rightward or downward from an edge, Start gives a stretch's
        ' near side. When they are measured leftward or upward, Ends gives it, so the stretch
        ' keeps the same span measured from whichever edge it is anchored to.
        Dim Start As Integer
        Dim ActualNotWidth As Single
        ' Unscaled stretch length, Ends - Start. For example, Start 400 and Ends 520 give 120,
        ' which at Scale 0.25 becomes 30 screen units once scaled.
        Dim CalcNotWidth As Integer
        ' The scaled width of NotsArr entry 0, in screen units. It is cut off the end of the track
        ' where the pass starts.
        Dim DefectsNearEnd As Integer
        ' Passed into SetupTrackAndDefects together with PriPlate's defect length, defect width
        ' and scale. No later step in this method reads either of these two values.
        Dim DefectWidthTank As Double
        Dim DefectLengthTank As Double
        ' Multiplied by PriPlate.Scale to give every track's thickness across the scan direction.
        ' The bottom-left and top-right vertical raster branches replace it with 250 before using
        ' it.
        Dim DefectLength As Integer
        Dim DefectWidth As Integer
        ' Indexes NotsArr and Nots in step. Every notch loop begins it at 1 because entry 0 is
        ' used up as the trim.
        Dim Ns As Integer

        ' Track height below is built from DefectLength as it stands after this call. The indices
        ' passed here are already 0-based.
        SetupTrackAndDefects(Row - 1, Plate - 1, DefectLength, DefectWidthTank, DefectLengthTank, SinglePlateStruct.PriPlate.DefectLength, SinglePlateStruct.PriPlate.DefectWidth, SinglePlateStruct.PriPlate.Scale)
        ' This line sits outside the Try, so a missing row, plate or Track array raises to the
        ' caller instead of being swallowed. An empty Track array gives -1, and every track loop
        ' below then runs zero times.
        NextTrack = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track.Length - 1
        ' ReDim without Preserve drops every track rectangle from the previous plate. Only tracks
        ' placed by this call are left in PriPlate.Track, and unplaced ones keep default
        ' rectangles.
        ReDim SinglePlateStruct.PriPlate.Track(NextTrack)
        ' Cleared before any layout work so transverse results from an earlier plate never
        ' survive, even when the layout below fails partway.
        SinglePlateStruct.PriPlate.Trans = Nothing
        ' Everything from here on runs inside one Try. A Nothing orientation or datum, or any
        ' other exception in a track, abandons the remaining tracks and the transverse fill, while
        ' the rectangles already written stay in PriPlate.Track.
        Try
            ' A Nothing PlateOrientation makes the ToUpper call below throw. The outer Catch
            ' absorbs it, so every track keeps the default rectangle left by the ReDim above.
            Dim Orientation As String = TankData.Tank.Row(Row - 1).Plates(Plate - 1).PlateOrientation
            Orientation = Orientation.ToUpper()
            ' Only "H" or "V", in either case, selects a layout; any other value leaves every
            ' track at its default rectangle, and no transverse fill runs.
            Select Case Orientation
                ' Horizontal plates: tracks run left-right, so the scaled track length is the
                ' rectangle width and HeightOfTrack is its height.
                Case Is = "H"
                    ' A Nothing datum throws at ToString and lands in the outer Catch, so no track
                    ' of this plate is placed and no transverse fill runs.
                    Dim TankDatum As String = TankData.Tank.Row(Row - 1).Plates(Plate - 1).TankDatum.ToString
                    TankDatum = TankDatum.ToUpper()
                    Dim ScanMethod As String = TankData.Tank.Row(Row - 1).Plates(Plate - 1).ScanMethod.ToString
                    ScanMethod.ToUpper()
                    ' The datum must match one of the four corner codes, in any case. Any other
                    ' value places no tracks and skips FillTransDefects.
                    Select Case TankDatum
                        ' Bottom-left datum. Vertical placement is handed to OverlapPlateBottom
                        ' with the plate's top and bottom edges, and distances along the track are
                        ' measured rightward from PltLeft.
                        Case "BL"
                            ' Left datums measure along the track from the plate's screen left
                            ' edge.
                            Dim PltLeft As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Left)
                            ' Integer copies of the plate edges. CInt rounds half to even, so an
                            ' edge at 40.5 becomes 40 and one at 41.5 becomes 42, and every X
                            ' value in this case is built from these rounded numbers.
                            Dim PltBottom As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Bottom)
                            ' On this left datum PltRght is read only by the raster reverse passes
                            ' and by FillTransDefects. Fixed tracks never use it.
                            Dim PltRght As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Right)
                            ' PltTop and PltBottom are passed unchanged to OverlapPlateBottom for
                            ' every track and to FillTransDefects after the loop.
                            Dim PltTop As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Top)
                            ' Thickness of one track across the scan direction in screen units.
                            ' For example, DefectLength 300 at Scale 0.4 gives 120.
                            Dim HeightOfTrack As Double = DefectLength * SinglePlateStruct.PriPlate.Scale
                            ' An unmatched scan method skips the track loop, but FillTransDefects
                            ' after this Select still runs.
                            Select Case ScanMethod
                                ' Fixed scan: every track runs the same way, starting at the datum
                                ' side.
                                Case Is = "Fixed"
                                    ' NextTrack is -1 for a plate with no tracks, so the body
                                    ' never runs and only FillTransDefects follows for this datum.
                                    For TrackNumber = 0 To NextTrack
                                        ' Entry 0 is read in its own Try, so a track with no
                                        ' clear-stretch data still gets its rectangle. Only the
                                        ' notch part further down is skipped for it.
                                        Try
                                            ' NotsArr entry 0 is never drawn as a notch. Its
                                            ' width, Ends - Start in source units, only trims the
                                            ' start of the track.
                                            Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                            Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                            CalcNotWidth = Ends - Start
                                        Catch ex As Exception
                                            ' A Nothing or empty NotsArr throws on entry 0. The
                                            ' zero width then draws the track at its full scaled
                                            ' length.
                                            Ends = 0
                                            Start = 0
                                            CalcNotWidth = 0
                                        End Try
                                        ' CInt rounds half to even. For example, 10 * 0.25 = 2.5
                                        ' gives 2, not 3.
                                        DefectsNearEnd = CInt(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                        ' Scaled and rounded track length. For example, Length
                                        ' 2000 at Scale 0.25 gives 500.
                                        Dim WidthOfTrack As Integer = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PriPlate.Scale)
                                        ' The track begins after the trimmed stretch. With PltLeft
                                        ' 50, entry 0 from 0 to 400 and Scale 0.25, the track
                                        ' starts at X = 150.
                                        SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.X = CSng(PltLeft + DefectsNearEnd)
                                        Dim YPos As Integer = CInt(PltBottom - ((TrackNumber + 1) * HeightOfTrack))
                                        ' Rect.Y of the track is not set in this method, and the
                                        ' notch loop copies it. Whatever positions the track
                                        ' vertically must run before that loop.
                                        OverlapPlateBottom(Row, Plate, SinglePlateStruct.PriPlate, TrackNumber, PltTop, PltBottom, HeightOfTrack, SinglePlateStruct.PriPlate.Scale, False)
                                        ' Continuing the example, a width of 500 - 100 = 400 puts
                                        ' the right end at 550, which is PltLeft + the full scaled
                                        ' length.
                                        SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Width = CSng(WidthOfTrack - DefectsNearEnd)
                                        ' The height is the unrounded Double thickness converted
                                        ' to Single, unlike the X and width, which are rounded
                                        ' integers. DefectLength 250 at Scale 0.25 stores 62.5.
                                        SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Height = CSng(HeightOfTrack)
                                        ' The trim lookup above falls back to a zero width when
                                        ' NotsArr is missing. Here a missing array instead ends
                                        ' the track's iteration, because there is nothing to size
                                        ' Nots against.
                                        Try
                                            ' A Nothing NotsArr throws here, and Continue For
                                            ' skips only the notches. The track rectangle set
                                            ' above is kept.
                                            Repeats = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                        Catch ex As Exception
                                            ' Jumping past the ReDim means no Nots array is sized
                                            ' for this track in this call.
                                            Continue For
                                        End Try
                                        ' Sized to match NotsArr so Nots(Ns) lines up with
                                        ' NotsArr(Ns). Nots(0) stays a default rectangle because
                                        ' entry 0 was used for trimming.
                                        ReDim Preserve SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Repeats)
                                        ' Starts at 1 because entry 0 trimmed the track above.
                                        ' When Repeats is 0 or -1 this loop does not run.
                                        For Ns = 1 To Repeats
                                            ' NotsArr entries carry a 1-based track number. Only
                                            ' entries tagged with this track are placed; others
                                            ' keep a zero rectangle at their index.
                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).TrackNumber = TrackNumber + 1 Then
                                                Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Ends
                                                Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Start
                                                CalcNotWidth = Ends - Start
                                                ' Scaled notch width. For example, Start 600 and
                                                ' Ends 800 at Scale 0.25 give 50.
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Width = CSng(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                                ' Each notch takes the full track thickness, so it
                                                ' covers the track rectangle across its whole
                                                ' height.
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Height = CSng(HeightOfTrack)
                                                ' Measured from the left edge by Start. Continuing
                                                ' the example, X = PltLeft + 150, spanning to
                                                ' PltLeft + 200.
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.X = CSng(PltLeft + (Start * SinglePlateStruct.PriPlate.Scale))
                                                ' Takes the track's Y as it stands now, so it
                                                ' depends on the track being positioned before this
                                                ' loop.
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Y = SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Y
                                            End If
                                        Next
                                    Next
                                ' Raster scan: passes alternate direction. Even-numbered tracks
                                ' (0, 2, ...) run from the left edge and odd ones from the right
                                ' edge.
                                Case Is = "Raster"
                                    ' The per-track steps match the Fixed branch, and only the
                                    ' anchoring of odd tracks differs. Tracks 0, 2, 4 land exactly
                                    ' where a Fixed plate would put them, and tracks 1, 3, 5
                                    ' mirror them against the right edge.
                                    For TrackNumber = 0 To NextTrack
                                        Try
                                            Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                            Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                            CalcNotWidth = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            CalcNotWidth = 0
                                        End Try
                                        ' Computed before the parity test, so forward and reverse
                                        ' passes trim by the same amount. The direction only
                                        ' decides which end the trim comes off.
                                        DefectsNearEnd = CInt(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                        Dim WidthOfTrack As Integer = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PriPlate.Scale)
                                        ' IEEERemainder returns 1 or -1 for odd values (1 gives 1,
                                        ' 3 gives -1) and 0 for even, so the test must stay "<> 0"
                                        ' rather than "= 1".
                                        If Math.IEEERemainder(CDbl(TrackNumber), 2) <> 0 Then
                                            ' Reverse pass: the track is anchored at the right
                                            ' edge. With PltRght 550 and a scaled length of 500, X
                                            ' = 50.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.X = CSng(PltRght - WidthOfTrack)
                                            Dim YPos As Integer = CInt(PltBottom - ((TrackNumber + 1) * HeightOfTrack))
                                            ' The reverse pass goes through OverlapPlateBottom
                                            ' with the same edges as the forward pass, so only X
                                            ' and the notch positions depend on direction.
                                            OverlapPlateBottom(Row, Plate, SinglePlateStruct.PriPlate, TrackNumber, PltTop, PltBottom, HeightOfTrack, SinglePlateStruct.PriPlate.Scale, False)
                                            ' The trimmed stretch comes off the right end, where
                                            ' this pass starts. With DefectsNearEnd 100 the track
                                            ' spans 50 to 450.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Width = CSng(WidthOfTrack - DefectsNearEnd)
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Height = CSng(HeightOfTrack)
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Height = CSng(HeightOfTrack)
                                            Try
                                                Repeats = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ReDim Preserve SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Repeats)
                                            For Ns = 1 To Repeats
                                                ' The tag test stays TrackNumber + 1 on reverse
                                                ' passes. Direction changes where a notch sits, not
                                                ' which entries qualify.
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).TrackNumber = TrackNumber + 1 Then
                                                    Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Ends
                                                    Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Start
                                                    CalcNotWidth = Ends - Start
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Width = CSng(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Height = CSng(HeightOfTrack)
                                                    ' On a reverse pass, distances run leftward from the
                                                    ' right edge, so the notch's left side is found from
                                                    ' Ends. For example, Start 100 and Ends 300 at Scale
                                                    ' 0.5 give X = PltRght - 150 and width 100, spanning
                                                    ' to PltRght - 50.
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.X = CSng(PltRght - (Ends * SinglePlateStruct.PriPlate.Scale))
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Y = SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Y
                                                End If
                                            Next
                                        Else
                                            ' Forward passes repeat the Fixed layout exactly, so a
                                            ' change there needs the same change here.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.X = CSng(PltLeft + DefectsNearEnd)
                                            Dim YPos As Integer = CInt(PltBottom - ((TrackNumber + 1) * HeightOfTrack))
                                            OverlapPlateBottom(Row, Plate, SinglePlateStruct.PriPlate, TrackNumber, PltTop, PltBottom, HeightOfTrack, SinglePlateStruct.PriPlate.Scale, False)
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Width = CSng(WidthOfTrack - DefectsNearEnd)
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Height = CSng(HeightOfTrack)
                                            Try
                                                Repeats = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ReDim Preserve SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Repeats)
                                            For Ns = 1 To Repeats
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).TrackNumber = TrackNumber + 1 Then
                                                    Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Ends
                                                    Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Start
                                                    CalcNotWidth = Ends - Start
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Width = CSng(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Height = CSng(HeightOfTrack)
                                                    ' With PltLeft 50, Start 600 and Scale 0.25, the
                                                    ' notch starts at 200, the same place it would on a
                                                    ' Fixed plate.
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.X = CSng(PltLeft + (Start * SinglePlateStruct.PriPlate.Scale))
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Y = SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Y
                                                End If
                                            Next
                                        End If
                                    Next
                            End Select
                            ' Runs once after all tracks are placed, with the screen left edge
                            ' passed before the screen right edge.
                            FillTransDefects(Row, Plate, PltLeft, PltRght, PltTop, PltBottom, HeightOfTrack, TankDatum)
                        ' Bottom-right datum. Vertical handling is the same as for BL, but
                        ' distances along the track are measured from the plate's screen right
                        ' edge.
                        Case Is = "BR"
                            ' For right-hand datums the names are swapped. PltLeft holds the
                            ' plate's screen right edge and PltRght its screen left edge, so every
                            ' distance below is measured leftward from PltLeft.
                            Dim PltRght As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Left)
                            ' Bottom and top keep their usual meaning on this datum; only the left
                            ' and right names are swapped.
                            Dim PltBottom As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Bottom)
                            Dim PltLeft As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Right)
                            Dim PltTop As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Top)
                            ' Same thickness rule as the BL case. For example, DefectLength 200 at
                            ' Scale 0.5 gives 100.
                            Dim HeightOfTrack As Double = DefectLength * SinglePlateStruct.PriPlate.Scale
                            Select Case ScanMethod
                                ' Fixed on a right datum pins every track to the screen right edge
                                ' and shortens it at that end by the trim.
                                Case Is = "Fixed"
                                    For TrackNumber = 0 To NextTrack
                                        Try
                                            Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                            Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                            CalcNotWidth = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            CalcNotWidth = 0
                                        End Try
                                        DefectsNearEnd = CInt(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                        Dim WidthOfTrack As Integer = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PriPlate.Scale)
                                        ' The scaled length minus the trim. The rectangle runs
                                        ' from PltLeft - WidthOfTrack to PltLeft - DefectsNearEnd,
                                        ' leaving the trimmed stretch against the right-hand datum
                                        ' edge.
                                        SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Width = CSng(WidthOfTrack - DefectsNearEnd)
                                        SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Height = CSng(HeightOfTrack)
                                        ' For example, with the screen right edge 550 and
                                        ' WidthOfTrack 500, X = 50. With DefectsNearEnd 100 the
                                        ' track stops at 450.
                                        SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.X = CSng(PltLeft - WidthOfTrack)
                                        Dim YPos As Integer = CInt(PltBottom - ((TrackNumber + 1) * HeightOfTrack))
                                        OverlapPlateBottom(Row, Plate, SinglePlateStruct.PriPlate, TrackNumber, PltTop, PltBottom, HeightOfTrack, SinglePlateStruct.PriPlate.Scale, False)
                                        Try
                                            Repeats = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                        Catch ex As Exception
                                            Continue For
                                        End Try
                                        ReDim Preserve SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Repeats)
                                        For Ns = 1 To Repeats
                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).TrackNumber = TrackNumber + 1 Then
                                                Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Ends
                                                Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Start
                                                CalcNotWidth = Ends - Start
                                                ' For example, Start 100 and Ends 300 at Scale 0.5
                                                ' give width 100. With the screen right edge at 550
                                                ' the notch spans 400 to 500, so its right side sits
                                                ' Start * Scale in from the edge.
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Width = CSng(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Height = CSng(HeightOfTrack)
                                                ' Distances run leftward from the datum edge, so the
                                                ' notch's screen left side is PltLeft - Ends *
                                                ' Scale.
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.X = CSng(PltLeft - (Ends * SinglePlateStruct.PriPlate.Scale))
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Y = SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Y
                                            End If
                                        Next
                                    Next
                                ' On a right datum the even tracks run from the right edge and the
                                ' odd tracks run back from the left edge.
                                Case Is = "Raster"
                                    ' Tracks 0, 2, ... follow the Fixed right-datum layout, and
                                    ' tracks 1, 3, ... start at the screen left edge held in
                                    ' PltRght.
                                    For TrackNumber = 0 To NextTrack
                                        Try
                                            Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                            Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                            CalcNotWidth = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            CalcNotWidth = 0
                                        End Try
                                        DefectsNearEnd = CInt(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                        Dim WidthOfTrack As Integer = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PriPlate.Scale)
                                        ' True for odd track numbers; see the IEEERemainder note
                                        ' in the BL raster branch.
                                        If Math.IEEERemainder(CDbl(TrackNumber), 2) <> 0 Then
                                            ' PltRght here is the screen left edge. The return
                                            ' pass starts there, so the trimmed stretch is skipped
                                            ' by adding DefectsNearEnd.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.X = CSng(PltRght + DefectsNearEnd)
                                            Dim YPos As Integer = CInt(PltBottom - ((TrackNumber + 1) * HeightOfTrack))
                                            OverlapPlateBottom(Row, Plate, SinglePlateStruct.PriPlate, TrackNumber, PltTop, PltBottom, HeightOfTrack, SinglePlateStruct.PriPlate.Scale, False)
                                            ' With the screen left edge at 50, WidthOfTrack 500
                                            ' and DefectsNearEnd 100, X is 150 and the width 400.
                                            ' The track ends at 550, the far end of its full
                                            ' scaled length.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Width = CSng(WidthOfTrack - DefectsNearEnd)
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Height = CSng(HeightOfTrack)
                                            Try
                                                Repeats = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ReDim Preserve SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Repeats)
                                            For Ns = 1 To Repeats
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).TrackNumber = TrackNumber + 1 Then
                                                    Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Ends
                                                    Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Start
                                                    CalcNotWidth = Ends - Start
                                                    ' For example, Start 200 and Ends 280 at Scale 0.5
                                                    ' give a width of 40, placed from the screen left
                                                    ' edge + 100.
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Width = CSng(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Height = CSng(HeightOfTrack)
                                                    ' Measured rightward from the screen left edge by
                                                    ' Start, matching the direction of this pass.
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.X = CSng(PltRght + (Start * SinglePlateStruct.PriPlate.Scale))
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Y = SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Y
                                                End If
                                            Next
                                        Else
                                            ' Even tracks match the Fixed right-datum layout.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.X = CSng(PltLeft - WidthOfTrack)
                                            Dim YPos As Integer = CInt(PltBottom - ((TrackNumber + 1) * HeightOfTrack))
                                            OverlapPlateBottom(Row, Plate, SinglePlateStruct.PriPlate, TrackNumber, PltTop, PltBottom, HeightOfTrack, SinglePlateStruct.PriPlate.Scale, False)
                                            ' Width excludes the trim at the right. With the
                                            ' screen right edge at 600, WidthOfTrack 400 and
                                            ' DefectsNearEnd 40, the track spans 200 to 560.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Width = CSng(WidthOfTrack - DefectsNearEnd)
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Height = CSng(HeightOfTrack)
                                            Try
                                                Repeats = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ReDim Preserve SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Repeats)
                                            For Ns = 1 To Repeats
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).TrackNumber = TrackNumber + 1 Then
                                                    Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Ends
                                                    Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Start
                                                    CalcNotWidth = Ends - Start
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Width = CSng(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Height = CSng(HeightOfTrack)
                                                    ' Mirrored as in the Fixed right layout, so the
                                                    ' notch's right side is the screen right edge -
                                                    ' Start * Scale.
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.X = CSng(PltLeft - (Ends * SinglePlateStruct.PriPlate.Scale))
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Y = SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Y
                                                End If
                                            Next
                                        End If
                                    Next
                            End Select
                            ' PltRght holds the screen left edge here, so the arguments keep the
                            ' same left-then-right order as the BL call.
                            FillTransDefects(Row, Plate, PltRght, PltLeft, PltTop, PltBottom, HeightOfTrack, TankDatum)
                        ' Top datums stack tracks down from the top edge and use OverlapPlateTop
                        ' instead of OverlapPlateBottom. The X layout matches the bottom-datum
                        ' cases.
                        Case Is = "TL"
                            Dim HeightOfTrack As Double = DefectLength * SinglePlateStruct.PriPlate.Scale
                            Dim PltLeft As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Left)
                            Dim PltBottom As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Bottom)
                            Dim PltRght As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Right)
                            Dim PltTop As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Top)
                            Select Case ScanMethod
                                Case Is = "Fixed"
                                    For TrackNumber = 0 To NextTrack
                                        Try
                                            Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                            Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                            CalcNotWidth = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            CalcNotWidth = 0
                                        End Try
                                        DefectsNearEnd = CInt(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                        Dim WidthOfTrack As Integer = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PriPlate.Scale)
                                        ' PltLeft and PltBottom are refreshed from PlateDimens on
                                        ' every pass, so each track's X uses the plate edge as it
                                        ' stands at that iteration.
                                        PltLeft = CInt(SinglePlateStruct.PriPlate.PlateDimens.Left)
                                        PltBottom = CInt(SinglePlateStruct.PriPlate.PlateDimens.Bottom)
                                        ' Same trim rule as the bottom-left case: the track starts
                                        ' DefectsNearEnd past the left edge.
                                        SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.X = CSng(PltLeft + DefectsNearEnd)
                                        Dim YPos As Integer = CInt(PltTop + (TrackNumber * HeightOfTrack))
                                        ' As with the bottom datums, the notch loop copies the
                                        ' track's Rect.Y, so this call has to stay ahead of it.
                                        OverlapPlateTop(Row, Plate, SinglePlateStruct.PriPlate, TrackNumber, PltTop, PltBottom, HeightOfTrack, SinglePlateStruct.PriPlate.Scale, False)
                                        ' With PltLeft 20, WidthOfTrack 300 and DefectsNearEnd 60,
                                        ' X is 80 and the width 240. The track ends at 320, which
                                        ' is PltLeft + the full scaled length.
                                        SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Width = CSng(WidthOfTrack - DefectsNearEnd)
                                        SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Height = CSng(HeightOfTrack)
                                        Try
                                            Repeats = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                        Catch ex As Exception
                                            Continue For
                                        End Try
                                        ReDim Preserve SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Repeats)
                                        For Ns = 1 To Repeats
                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).TrackNumber = TrackNumber + 1 Then
                                                Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Ends
                                                Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Start
                                                CalcNotWidth = Ends - Start
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Width = CSng(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Height = CSng(HeightOfTrack)
                                                ' Top-left notches use the same rightward rule as
                                                ' BL. Start 120 at Scale 0.5 puts the notch at
                                                ' PltLeft + 60.
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.X = CSng(PltLeft + (Start * SinglePlateStruct.PriPlate.Scale))
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Y = SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Y
                                            End If
                                        Next
                                    Next
                                Case Is = "Raster"
                                    For TrackNumber = 0 To NextTrack
                                        Try
                                            Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                            Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                            CalcNotWidth = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            CalcNotWidth = 0
                                        End Try
                                        DefectsNearEnd = CInt(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                        Dim WidthOfTrack As Integer = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PriPlate.Scale)
                                        ' Odd tracks run back from the right edge, exactly as in
                                        ' the BL raster branch.
                                        If Math.IEEERemainder(CDbl(TrackNumber), 2) <> 0 Then
                                            ' With PltRght 600 and WidthOfTrack 450, X is 150. The
                                            ' width set below removes DefectsNearEnd from the
                                            ' right, where this pass begins.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.X = CSng(PltRght - WidthOfTrack)
                                            Dim YPos As Integer = CInt(PltTop + (TrackNumber * HeightOfTrack))
                                            ' Reverse passes still use OverlapPlateTop with the
                                            ' same edges, so direction affects only X and notch
                                            ' placement.
                                            OverlapPlateTop(Row, Plate, SinglePlateStruct.PriPlate, TrackNumber, PltTop, PltBottom, HeightOfTrack, SinglePlateStruct.PriPlate.Scale, False)
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Width = CSng(WidthOfTrack - DefectsNearEnd)
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Height = CSng(HeightOfTrack)
                                            Try
                                                Repeats = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ReDim Preserve SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Repeats)
                                            For Ns = 1 To Repeats
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).TrackNumber = TrackNumber + 1 Then
                                                    Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Ends
                                                    Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Start
                                                    CalcNotWidth = Ends - Start
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Width = CSng(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Height = CSng(HeightOfTrack)
                                                    ' Reverse pass: measured leftward from the right
                                                    ' edge by Ends.
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.X = CSng(PltRght - (Ends * SinglePlateStruct.PriPlate.Scale))
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Y = SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Y
                                                End If
                                            Next
                                        Else
                                            ' Even tracks take the Fixed top-left X layout,
                                            ' including the trim at the left edge.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.X = CSng(PltLeft + DefectsNearEnd)
                                            Dim YPos As Integer = CInt(PltTop + (TrackNumber * HeightOfTrack))
                                            OverlapPlateTop(Row, Plate, SinglePlateStruct.PriPlate, TrackNumber, PltTop, PltBottom, HeightOfTrack, SinglePlateStruct.PriPlate.Scale, False)
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Width = CSng(WidthOfTrack - DefectsNearEnd)
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Height = CSng(HeightOfTrack)
                                            Try
                                                Repeats = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ReDim Preserve SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Repeats)
                                            For Ns = 1 To Repeats
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).TrackNumber = TrackNumber + 1 Then
                                                    Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Ends
                                                    Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Start
                                                    CalcNotWidth = Ends - Start
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Width = CSng(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Height = CSng(HeightOfTrack)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.X = CSng(PltLeft + (Start * SinglePlateStruct.PriPlate.Scale))
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Y = SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Y
                                                End If
                                            Next
                                        End If
                                    Next
                            End Select
                            ' Left datum, so the screen left and right edges pass in their natural
                            ' order.
                            FillTransDefects(Row, Plate, PltLeft, PltRght, PltTop, PltBottom, HeightOfTrack, TankDatum)
                        ' Top-right datum. Vertical placement goes through OverlapPlateTop, and X
                        ' is mirrored from the screen right edge as in BR.
                        Case Is = "TR"
                            Dim HeightOfTrack As Double = DefectLength * SinglePlateStruct.PriPlate.Scale
                            ' Same name swap as BR: PltLeft is the screen right edge and PltRght
                            ' the screen left edge.
                            Dim PltRght As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Left)
                            Dim PltBottom As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Bottom)
                            Dim PltLeft As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Right)
                            Dim PltTop As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Top)
                            Select Case ScanMethod
                                Case Is = "Fixed"
                                    For TrackNumber = 0 To NextTrack
                                        Try
                                            Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                            Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                            CalcNotWidth = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            CalcNotWidth = 0
                                        End Try
                                        DefectsNearEnd = CInt(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                        Dim WidthOfTrack As Integer = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PriPlate.Scale)
                                        ' Anchored so the track ends at the right-hand datum edge
                                        ' before the trim is taken off the width.
                                        SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.X = CSng(PltLeft - WidthOfTrack)
                                        Dim YPos As Integer = CInt(PltTop + (TrackNumber * HeightOfTrack))
                                        OverlapPlateTop(Row, Plate, SinglePlateStruct.PriPlate, TrackNumber, PltTop, PltBottom, HeightOfTrack, SinglePlateStruct.PriPlate.Scale, False)
                                        ' With the screen right edge at 700, WidthOfTrack 500 and
                                        ' DefectsNearEnd 50, X is 200. The width 450 then stops
                                        ' the track at 650, short of the edge by the trim.
                                        SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Width = CSng(WidthOfTrack - DefectsNearEnd)
                                        SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Height = CSng(HeightOfTrack)
                                        Try
                                            Repeats = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                        Catch ex As Exception
                                            Continue For
                                        End Try
                                        ReDim Preserve SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Repeats)
                                        For Ns = 1 To Repeats
                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).TrackNumber = TrackNumber + 1 Then
                                                Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Ends
                                                Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Start
                                                CalcNotWidth = Ends - Start
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Width = CSng(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Height = CSng(HeightOfTrack)
                                                ' The notch's right side lands at the screen right
                                                ' edge - Start * Scale. Start 40 and Ends 100 at
                                                ' Scale 0.5 span the screen right edge - 50 to the
                                                ' screen right edge - 20.
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.X = CSng(PltLeft - (Ends * SinglePlateStruct.PriPlate.Scale))
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Y = SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Y
                                            End If
                                        Next
                                    Next
                                ' Odd tracks return from the screen left edge, and even tracks
                                ' keep the Fixed top-right layout.
                                Case Is = "Raster"
                                    For TrackNumber = 0 To NextTrack
                                        Try
                                            Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                            Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                            CalcNotWidth = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            CalcNotWidth = 0
                                        End Try
                                        DefectsNearEnd = CInt(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                        Dim WidthOfTrack As Integer = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PriPlate.Scale)
                                        If Math.IEEERemainder(CDbl(TrackNumber), 2) <> 0 Then
                                            ' Odd tracks start from the screen left edge (PltRght
                                            ' here) and skip the trimmed stretch there.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.X = CSng(PltRght + DefectsNearEnd)
                                            Dim YPos As Integer = CInt(PltTop + (TrackNumber * HeightOfTrack))
                                            OverlapPlateTop(Row, Plate, SinglePlateStruct.PriPlate, TrackNumber, PltTop, PltBottom, HeightOfTrack, SinglePlateStruct.PriPlate.Scale, False)
                                            ' With the screen left edge at 100, WidthOfTrack 500
                                            ' and DefectsNearEnd 50, the track spans 150 to 600.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Width = CSng(WidthOfTrack - DefectsNearEnd)
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Height = CSng(HeightOfTrack)
                                            Try
                                                Repeats = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ReDim Preserve SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Repeats)
                                            For Ns = 1 To Repeats
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).TrackNumber = TrackNumber + 1 Then
                                                    Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Ends
                                                    Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Start
                                                    CalcNotWidth = Ends - Start
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Width = CSng(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Height = CSng(HeightOfTrack)
                                                    ' Measured rightward by Start from the screen left
                                                    ' edge, which is where this pass starts.
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.X = CSng(PltRght + (Start * SinglePlateStruct.PriPlate.Scale))
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Y = SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Y
                                                End If
                                            Next
                                        Else
                                            ' Even tracks repeat the Fixed top-right X rule and
                                            ' end DefectsNearEnd short of the screen right edge.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.X = CSng(PltLeft - WidthOfTrack)
                                            Dim YPos As Integer = CInt(PltTop + (TrackNumber * HeightOfTrack))
                                            OverlapPlateTop(Row, Plate, SinglePlateStruct.PriPlate, TrackNumber, PltTop, PltBottom, HeightOfTrack, SinglePlateStruct.PriPlate.Scale, False)
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Width = CSng(WidthOfTrack - DefectsNearEnd)
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Height = CSng(HeightOfTrack)
                                            Try
                                                Repeats = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ReDim Preserve SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Repeats)
                                            For Ns = 1 To Repeats
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).TrackNumber = TrackNumber + 1 Then
                                                    Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Ends
                                                    Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Start
                                                    CalcNotWidth = Ends - Start
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Width = CSng(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Height = CSng(HeightOfTrack)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.X = CSng(PltLeft - (Ends * SinglePlateStruct.PriPlate.Scale))
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Y = SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Y
                                                End If
                                            Next
                                        End If
                                    Next
                            End Select
                            ' Arguments are swapped back so the screen left edge comes first.
                            FillTransDefects(Row, Plate, PltRght, PltLeft, PltTop, PltBottom, HeightOfTrack, TankDatum)
                    End Select
                ' Vertical plates: tracks run up-down, so HeightOfTrack becomes the rectangle
                ' width and the scaled track length becomes its height. Screen Y grows downward,
                ' so a bottom start subtracts from PltBottom.
                Case Is = "V"
                    ' Vertical plates read datum and scan method the same way as horizontal ones.
                    ' An unmatched datum places no tracks and skips VerticalTransDefects.
                    Dim TankDatum As String = TankData.Tank.Row(Row - 1).Plates(Plate - 1).TankDatum.ToString
                    TankDatum = TankDatum.ToUpper()
                    Dim ScanMethod As String = TankData.Tank.Row(Row - 1).Plates(Plate - 1).ScanMethod.ToString
                    ScanMethod.ToUpper()
                    Select Case TankDatum
                        ' Bottom-left vertical datum. Tracks are placed across from PltLeft
                        ' through OverlapPlateLeft, and their lengths are measured upward from
                        ' PltBottom.
                        Case "BL"
                            ' Here this is the across-track thickness of a vertical track, used as
                            ' the rectangle width.
                            Dim HeightOfTrack As Double = DefectLength * SinglePlateStruct.PriPlate.Scale
                            ' Integer plate edges, rounded half to even as in the horizontal
                            ' branches.
                            Dim PltLeft As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Left)
                            Dim PltBottom As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Bottom)
                            Dim PltRght As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Right)
                            Dim PltTop As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Top)
                            Select Case ScanMethod
                                ' Every Fixed track on this datum starts at the bottom edge and
                                ' runs upward.
                                Case Is = "Fixed"
                                    For TrackNumber = 0 To NextTrack
                                        Try
                                            Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                            Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                            CalcNotWidth = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            CalcNotWidth = 0
                                        End Try
                                        DefectsNearEnd = CInt(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                        ' Scaled track length, which vertical tracks use as the
                                        ' rectangle height. For example, Length 1600 at Scale 0.5
                                        ' gives 800.
                                        Dim WidthOfTrack As Integer = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PriPlate.Scale)
                                        Dim XPos As Integer = CInt(PltLeft + (TrackNumber * HeightOfTrack))
                                        ' Rect.X of vertical tracks is not set in this method, and
                                        ' the notch loop copies it. Whatever positions the track
                                        ' sideways must run before that loop.
                                        OverlapPlateLeft(Row, Plate, SinglePlateStruct.PriPlate, TrackNumber, PltLeft, PltRght, HeightOfTrack, SinglePlateStruct.PriPlate.Scale, False)
                                        ' Anchored so the track's lower end reaches PltBottom.
                                        ' With PltBottom 900 and WidthOfTrack 500, Y = 400.
                                        SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Y = CSng(PltBottom - WidthOfTrack)
                                        ' The vertical track width is the unrounded thickness.
                                        ' DefectLength 300 at Scale 0.25 gives 75.
                                        SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Width = CSng(HeightOfTrack)
                                        ' Taking the trim off the height leaves the trimmed
                                        ' stretch at the bottom, beside the datum. Continuing the
                                        ' example with DefectsNearEnd 100, the track spans Y 400
                                        ' to 800.
                                        SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Height = CSng(WidthOfTrack - DefectsNearEnd)
                                        Try
                                            Repeats = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                        Catch ex As Exception
                                            Continue For
                                        End Try
                                        ReDim Preserve SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Repeats)
                                        For Ns = 1 To Repeats
                                            ' Only entries tagged with this track's 1-based number
                                            ' are placed. For index 2 only entries tagged 3 are
                                            ' drawn.
                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).TrackNumber = TrackNumber + 1 Then
                                                Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Ends
                                                Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Start
                                                CalcNotWidth = Ends - Start
                                                ' Vertical notches swap axes as well: across-track
                                                ' thickness goes to Width, scaled stretch length to
                                                ' Height.
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Width = CSng(HeightOfTrack)
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Height = CSng(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                                ' Copies the track's X, so it depends on the track
                                                ' being positioned sideways before this loop.
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.X = SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.X
                                                ' Measured upward from the bottom edge. For example,
                                                ' Start 600 and Ends 800 at Scale 0.25 give Y =
                                                ' PltBottom - 200 and height 50, spanning to
                                                ' PltBottom - 150.
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Y = CSng(PltBottom - (Ends * SinglePlateStruct.PriPlate.Scale))
                                            End If
                                        Next
                                    Next
                                ' Even tracks climb from the bottom edge as in Fixed, and odd
                                ' tracks descend from the top edge.
                                Case Is = "Raster"
                                    For TrackNumber = 0 To NextTrack
                                        Try
                                            Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                            Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                            CalcNotWidth = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            CalcNotWidth = 0
                                        End Try
                                        ' The trim depends only on NotsArr entry 0 and Scale, so
                                        ' replacing DefectLength just below does not change it.
                                        DefectsNearEnd = CInt(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                        ' From here on, this branch uses DefectLength 250 in place
                                        ' of the value it started with. Because it is reassigned
                                        ' inside the loop, the change reaches VerticalTransDefects
                                        ' only when at least one track exists.
                                        DefectLength = 250
                                        ' Recomputed so the track width, notch width and later
                                        ' VerticalTransDefects call all use 250 * Scale. For
                                        ' example, Scale 0.4 gives 100.
                                        HeightOfTrack = DefectLength * SinglePlateStruct.PriPlate.Scale
                                        Dim WidthOfTrack As Integer = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PriPlate.Scale)
                                        ' True for odd track numbers; those passes run from the
                                        ' top edge down.
                                        If Math.IEEERemainder(CDbl(TrackNumber), 2) <> 0 Then
                                            Dim XPos As Integer = CInt(PltLeft + (TrackNumber * HeightOfTrack))
                                            ' Receives the overridden HeightOfTrack, so at Scale
                                            ' 0.5 every track in this branch is handed a thickness
                                            ' of 125.
                                            OverlapPlateLeft(Row, Plate, SinglePlateStruct.PriPlate, TrackNumber, PltLeft, PltRght, HeightOfTrack, SinglePlateStruct.PriPlate.Scale, False)
                                            ' Downward pass: the trim is skipped at the top, where
                                            ' this pass starts. With PltTop 100 and DefectsNearEnd
                                            ' 100, Y = 200.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Y = CSng(PltTop + DefectsNearEnd)
                                            ' With the override, the width is 250 * Scale. For
                                            ' example, Scale 0.5 gives 125.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Width = CSng(HeightOfTrack)
                                            ' With PltTop 100, WidthOfTrack 600 and DefectsNearEnd
                                            ' 100, the track spans Y 200 to 700. It reaches PltTop
                                            ' + WidthOfTrack, just as the upward passes reach
                                            ' PltBottom.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Height = CSng(WidthOfTrack - DefectsNearEnd)
                                            Try
                                                Repeats = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ReDim Preserve SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Repeats)
                                            For Ns = 1 To Repeats
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).TrackNumber = TrackNumber + 1 Then
                                                    Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Ends
                                                    Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Start
                                                    CalcNotWidth = Ends - Start
                                                    ' The notch thickness also uses the overridden
                                                    ' value, so notches stay as wide as their track.
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Width = CSng(HeightOfTrack)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Height = CSng(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.X = SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.X
                                                    ' Measured downward from the top edge by Start,
                                                    ' matching the direction of this pass.
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Y = CSng(PltTop + (Start * SinglePlateStruct.PriPlate.Scale))
                                                End If
                                            Next
                                        Else
                                            Dim XPos As Integer = CInt(PltLeft + (TrackNumber * HeightOfTrack))
                                            OverlapPlateLeft(Row, Plate, SinglePlateStruct.PriPlate, TrackNumber, PltLeft, PltRght, HeightOfTrack, SinglePlateStruct.PriPlate.Scale, False)
                                            ' Even tracks repeat the Fixed bottom-left layout.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Y = CSng(PltBottom - WidthOfTrack)
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Width = CSng(HeightOfTrack)
                                            ' Anchoring at PltBottom - WidthOfTrack with height
                                            ' WidthOfTrack - DefectsNearEnd leaves the trim at the
                                            ' bottom. With PltBottom 800, WidthOfTrack 600 and
                                            ' DefectsNearEnd 100, the track spans 200 to 700.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Height = CSng(WidthOfTrack - DefectsNearEnd)
                                            Try
                                                Repeats = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ReDim Preserve SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Repeats)
                                            For Ns = 1 To Repeats
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).TrackNumber = TrackNumber + 1 Then
                                                    Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Ends
                                                    Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Start
                                                    CalcNotWidth = Ends - Start
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Width = CSng(HeightOfTrack)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Height = CSng(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.X = SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.X
                                                    ' The notch's lower side is PltBottom - Start *
                                                    ' Scale, the upward counterpart of the descending
                                                    ' rule.
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Y = CSng(PltBottom - (Ends * SinglePlateStruct.PriPlate.Scale))
                                                End If
                                            Next
                                        End If
                                    Next
                            End Select
                            ' Gets the left datum's edges in natural order. CInt rounds half to
                            ' even, so for example 250 * 0.35 = 87.5 passes 88.
                            VerticalTransDefects(Row, Plate, PltLeft, PltRght, PltTop, PltBottom, CInt(HeightOfTrack), TankDatum)
                        ' Bottom-right vertical datum. OverlapPlateRight places tracks across from
                        ' the screen right edge, and lengths are measured along the same axis as
                        ' on BL.
                        Case Is = "BR"
                            ' Neither scan method on this datum replaces DefectLength, so this
                            ' thickness is used as computed here.
                            Dim HeightOfTrack As Double = DefectLength * SinglePlateStruct.PriPlate.Scale
                            ' Same name swap as the horizontal right datums: PltLeft is the screen
                            ' right edge and PltRght the screen left edge.
                            Dim PltRght As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Left)
                            Dim PltBottom As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Bottom)
                            Dim PltLeft As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Right)
                            Dim PltTop As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Top)
                            Select Case ScanMethod
                                Case Is = "Fixed"
                                    For TrackNumber = 0 To NextTrack
                                        Try
                                            Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                            Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                            CalcNotWidth = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            CalcNotWidth = 0
                                        End Try
                                        DefectsNearEnd = CInt(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                        Dim WidthOfTrack As Integer = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PriPlate.Scale)
                                        Dim XPos As Integer = CInt(PltLeft - ((TrackNumber + 1) * HeightOfTrack))
                                        ' Gets the screen left edge first, the same order
                                        ' OverlapPlateLeft receives on the left datums.
                                        OverlapPlateRight(Row, Plate, SinglePlateStruct.PriPlate, TrackNumber, PltRght, PltLeft, HeightOfTrack, SinglePlateStruct.PriPlate.Scale, False)
                                        ' Anchored so the track's lower end reaches PltBottom, as
                                        ' on the bottom-left datum.
                                        SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Y = CSng(PltBottom - WidthOfTrack)
                                        ' The thickness becomes the rectangle width, as
                                        ' DefectLength * Scale taken from SetupTrackAndDefects.
                                        SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Width = CSng(HeightOfTrack)
                                        ' With PltBottom 900, WidthOfTrack 400 and DefectsNearEnd
                                        ' 40, Y is 500 and the height 360 stops the track at 860.
                                        SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Height = CSng(WidthOfTrack - DefectsNearEnd)
                                        Try
                                            Repeats = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                        Catch ex As Exception
                                            Continue For
                                        End Try
                                        ReDim Preserve SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Repeats)
                                        For Ns = 1 To Repeats
                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).TrackNumber = TrackNumber + 1 Then
                                                Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Ends
                                                Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Start
                                                CalcNotWidth = Ends - Start
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Width = CSng(HeightOfTrack)
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Height = CSng(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.X = SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.X
                                                ' Measured upward from the bottom edge by Ends, as
                                                ' in the bottom-left Fixed case.
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Y = CSng(PltBottom - (Ends * SinglePlateStruct.PriPlate.Scale))
                                            End If
                                        Next
                                    Next

                                ' No 250 override happens here, unlike the bottom-left vertical
                                ' raster branch, so HeightOfTrack keeps DefectLength * Scale.
                                Case Is = "Raster"
                                    For TrackNumber = 0 To NextTrack
                                        Try
                                            Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                            Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                            CalcNotWidth = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            CalcNotWidth = 0
                                        End Try
                                        DefectsNearEnd = CInt(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                        Dim WidthOfTrack As Integer = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PriPlate.Scale)
                                        ' Odd tracks run from the top edge down; even tracks run
                                        ' from the bottom up.
                                        If Math.IEEERemainder(CDbl(TrackNumber), 2) <> 0 Then
                                            Dim XPos As Integer = CInt(PltLeft - ((TrackNumber + 1) * HeightOfTrack))
                                            OverlapPlateRight(Row, Plate, SinglePlateStruct.PriPlate, TrackNumber, PltRght, PltLeft, HeightOfTrack, SinglePlateStruct.PriPlate.Scale, False)
                                            ' The downward pass skips the trim at the top.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Y = CSng(PltTop + DefectsNearEnd)
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Width = CSng(HeightOfTrack)
                                            ' With PltTop 50, WidthOfTrack 400 and DefectsNearEnd
                                            ' 40, the track spans Y 90 to 450.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Height = CSng(WidthOfTrack - DefectsNearEnd)
                                            Try
                                                Repeats = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ReDim Preserve SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Repeats)
                                            For Ns = 1 To Repeats
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).TrackNumber = TrackNumber + 1 Then
                                                    Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Ends
                                                    Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Start
                                                    CalcNotWidth = Ends - Start
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Width = CSng(HeightOfTrack)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Height = CSng(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.X = SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.X
                                                    ' The descending pass measures notches down from
                                                    ' PltTop by Start. Start 200 and Ends 240 at Scale
                                                    ' 0.5 span PltTop + 100 to PltTop + 120.
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Y = CSng(PltTop + (Start * SinglePlateStruct.PriPlate.Scale))
                                                End If
                                            Next
                                        Else
                                            Dim XPos As Integer = CInt(PltLeft - ((TrackNumber + 1) * HeightOfTrack))
                                            OverlapPlateRight(Row, Plate, SinglePlateStruct.PriPlate, TrackNumber, PltRght, PltLeft, HeightOfTrack, SinglePlateStruct.PriPlate.Scale, False)
                                            ' Even tracks run up from the bottom edge and match
                                            ' the Fixed bottom-right layout.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Y = CSng(PltBottom - WidthOfTrack)
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Width = CSng(HeightOfTrack)
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Height = CSng(WidthOfTrack - DefectsNearEnd)
                                            Try
                                                Repeats = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ReDim Preserve SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Repeats)
                                            For Ns = 1 To Repeats
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).TrackNumber = TrackNumber + 1 Then
                                                    Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Ends
                                                    Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Start
                                                    CalcNotWidth = Ends - Start
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Width = CSng(HeightOfTrack)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Height = CSng(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.X = SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.X
                                                    ' The notch's lower side is PltBottom - Start *
                                                    ' Scale, matching the upward direction of the even
                                                    ' passes.
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Y = CSng(PltBottom - (Ends * SinglePlateStruct.PriPlate.Scale))
                                                End If
                                            Next
                                        End If
                                    Next
                            End Select
                            ' PltRght holds the screen left edge here, so the arguments stay in
                            ' screen left-then-right order.
                            VerticalTransDefects(Row, Plate, PltRght, PltLeft, PltTop, PltBottom, CInt(HeightOfTrack), TankDatum)
                        ' Top datums start vertical tracks at the top edge, so a Fixed pass trims
                        ' at the top and measures notches downward.
                        Case Is = "TL"
                            ' Top-left vertical datum. Tracks are placed across from PltLeft
                            ' through OverlapPlateLeft, and Fixed passes are measured from the top
                            ' edge.
                            Dim HeightOfTrack As Double = DefectLength * SinglePlateStruct.PriPlate.Scale
                            Dim PltLeft As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Left)
                            Dim PltBottom As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Bottom)
                            Dim PltRght As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Right)
                            Dim PltTop As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Top)
                            Select Case ScanMethod
                                Case Is = "Fixed"
                                    For TrackNumber = 0 To NextTrack
                                        Try
                                            Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                            Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                            CalcNotWidth = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            CalcNotWidth = 0
                                        End Try
                                        DefectsNearEnd = CInt(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                        Dim WidthOfTrack As Integer = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PriPlate.Scale)
                                        Dim XPos As Integer = CInt(PltLeft + (TrackNumber * HeightOfTrack))
                                        OverlapPlateLeft(Row, Plate, SinglePlateStruct.PriPlate, TrackNumber, PltLeft, PltRght, HeightOfTrack, SinglePlateStruct.PriPlate.Scale, False)
                                        ' Skips the trimmed stretch at the top edge. With PltTop
                                        ' 100 and DefectsNearEnd 100, Y = 200.
                                        SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Y = CSng(PltTop + DefectsNearEnd)
                                        SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Width = CSng(HeightOfTrack)
                                        ' Height excludes the trim, so the track still ends at
                                        ' PltTop + WidthOfTrack. With PltTop 100, DefectsNearEnd
                                        ' 100 and WidthOfTrack 500 it ends at 600.
                                        SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Height = CSng(WidthOfTrack - DefectsNearEnd)
                                        Try
                                            Repeats = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                        Catch ex As Exception
                                            Continue For
                                        End Try
                                        ReDim Preserve SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Repeats)
                                        For Ns = 1 To Repeats
                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).TrackNumber = TrackNumber + 1 Then
                                                Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Ends
                                                Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Start
                                                CalcNotWidth = Ends - Start
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Width = CSng(HeightOfTrack)
                                                ' For example, Start 80 and Ends 200 at Scale 0.5
                                                ' give a notch height of 60, placed from PltTop +
                                                ' 40.
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Height = CSng(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.X = SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.X
                                                ' Measured downward from the top edge by Start.
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Y = CSng(PltTop + (Start * SinglePlateStruct.PriPlate.Scale))
                                            End If
                                        Next
                                    Next
                                ' No DefectLength override here, so the thickness stays as
                                ' computed at the start of this case.
                                Case Is = "Raster"
                                    For TrackNumber = 0 To NextTrack
                                        Try
                                            Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                            Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                            CalcNotWidth = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            CalcNotWidth = 0
                                        End Try
                                        DefectsNearEnd = CInt(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                        Dim WidthOfTrack As Integer = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PriPlate.Scale)
                                        ' On a top datum the odd tracks are the upward passes,
                                        ' anchored at the bottom edge.
                                        If Math.IEEERemainder(CDbl(TrackNumber), 2) <> 0 Then
                                            Dim XPos As Integer = CInt(PltLeft + (TrackNumber * HeightOfTrack))
                                            OverlapPlateLeft(Row, Plate, SinglePlateStruct.PriPlate, TrackNumber, PltLeft, PltRght, HeightOfTrack, SinglePlateStruct.PriPlate.Scale, False)
                                            ' Anchored at the bottom. Taking the trim off the
                                            ' height leaves the trimmed stretch at the bottom,
                                            ' where this pass starts.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Y = CSng(PltBottom - WidthOfTrack)
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Width = CSng(HeightOfTrack)
                                            ' With PltBottom 1000, WidthOfTrack 600 and
                                            ' DefectsNearEnd 80, the track spans Y 400 to 920.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Height = CSng(WidthOfTrack - DefectsNearEnd)
                                            Try
                                                Repeats = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ReDim Preserve SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Repeats)
                                            For Ns = 1 To Repeats
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).TrackNumber = TrackNumber + 1 Then
                                                    Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Ends
                                                    Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Start
                                                    CalcNotWidth = Ends - Start
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Width = CSng(HeightOfTrack)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Height = CSng(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.X = SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.X
                                                    ' Upward pass: measured from the bottom edge by
                                                    ' Ends.
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Y = CSng(PltBottom - (Ends * SinglePlateStruct.PriPlate.Scale))
                                                End If
                                            Next
                                        Else
                                            Dim XPos As Integer = CInt(PltLeft + (TrackNumber * HeightOfTrack))
                                            OverlapPlateLeft(Row, Plate, SinglePlateStruct.PriPlate, TrackNumber, PltLeft, PltRght, HeightOfTrack, SinglePlateStruct.PriPlate.Scale, False)
                                            ' Even tracks repeat the Fixed top-left layout.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Y = CSng(PltTop + DefectsNearEnd)
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Width = CSng(HeightOfTrack)
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Height = CSng(WidthOfTrack - DefectsNearEnd)
                                            Try
                                                Repeats = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ReDim Preserve SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Repeats)
                                            For Ns = 1 To Repeats
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).TrackNumber = TrackNumber + 1 Then
                                                    Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Ends
                                                    Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Start
                                                    CalcNotWidth = Ends - Start
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Width = CSng(HeightOfTrack)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Height = CSng(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.X = SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.X
                                                    ' Downward passes measure by Start from PltTop, so a
                                                    ' notch keeps the same distance from the top edge on
                                                    ' every even track.
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Y = CSng(PltTop + (Start * SinglePlateStruct.PriPlate.Scale))
                                                End If
                                            Next
                                        End If
                                    Next
                            End Select
                            ' Left datum, so the edges pass in natural order.
                            VerticalTransDefects(Row, Plate, PltLeft, PltRght, PltTop, PltBottom, CInt(HeightOfTrack), TankDatum)
                        ' Top-right vertical datum. OverlapPlateRight places tracks across from
                        ' the screen right edge, and Fixed passes run down from the top.
                        Case Is = "TR"
                            ' The Raster branch below recomputes this after replacing
                            ' DefectLength, while Fixed keeps this value.
                            Dim HeightOfTrack As Double = DefectLength * SinglePlateStruct.PriPlate.Scale
                            ' Same name swap as the other right datums: PltLeft is the screen
                            ' right edge and PltRght the screen left edge.
                            Dim PltRght As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Left)
                            Dim PltBottom As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Bottom)
                            Dim PltLeft As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Right)
                            Dim PltTop As Integer = CInt(SinglePlateStruct.PriPlate.PlateDimens.Top)
                            Select Case ScanMethod
                                Case Is = "Fixed"
                                    For TrackNumber = 0 To NextTrack
                                        Try
                                            Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                            Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                            CalcNotWidth = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            CalcNotWidth = 0
                                        End Try
                                        DefectsNearEnd = CInt(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                        Dim WidthOfTrack As Integer = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PriPlate.Scale)
                                        Dim XPos As Integer = CInt(PltLeft - ((TrackNumber + 1) * HeightOfTrack))
                                        ' Gets the screen left edge first, matching the other
                                        ' vertical calls.
                                        OverlapPlateRight(Row, Plate, SinglePlateStruct.PriPlate, TrackNumber, PltRght, PltLeft, HeightOfTrack, SinglePlateStruct.PriPlate.Scale, False)
                                        ' Top datum, so the Fixed layout skips the trimmed stretch
                                        ' at the top.
                                        SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Y = CSng(PltTop + DefectsNearEnd)
                                        SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Width = CSng(HeightOfTrack)
                                        ' With PltTop 0, WidthOfTrack 300 and DefectsNearEnd 30,
                                        ' the track spans Y 30 to 300.
                                        SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Height = CSng(WidthOfTrack - DefectsNearEnd)
                                        Try
                                            Repeats = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                        Catch ex As Exception
                                            Continue For
                                        End Try
                                        ReDim Preserve SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Repeats)
                                        For Ns = 1 To Repeats
                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).TrackNumber = TrackNumber + 1 Then
                                                Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Ends
                                                Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Start
                                                CalcNotWidth = Ends - Start
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Width = CSng(HeightOfTrack)
                                                ' Thickness and stretch length swap axes as in every
                                                ' vertical case. Start 50 and Ends 90 at Scale 0.5
                                                ' give a height of 20 at PltTop + 25.
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Height = CSng(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.X = SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.X
                                                ' Measured downward from the top edge by Start.
                                                SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Y = CSng(PltTop + (Start * SinglePlateStruct.PriPlate.Scale))
                                            End If
                                        Next
                                    Next
                                Case Is = "Raster"
                                    ' The 250 override is set before the loop here, so every track
                                    ' and the VerticalTransDefects call use it even when the plate
                                    ' has no tracks. This differs from the bottom-left raster
                                    ' branch, which sets it inside the loop.
                                    DefectLength = 250
                                    ' For example, Scale 0.4 gives a track width of 100.
                                    HeightOfTrack = DefectLength * SinglePlateStruct.PriPlate.Scale
                                    ' Every iteration already sees HeightOfTrack = 250 * Scale, so
                                    ' the Overlap call and the rectangle widths use it from track
                                    ' 0 on.
                                    For TrackNumber = 0 To NextTrack
                                        Try
                                            Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                            Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                            CalcNotWidth = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            CalcNotWidth = 0
                                        End Try
                                        DefectsNearEnd = CInt(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                        Dim WidthOfTrack As Integer = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PriPlate.Scale)
                                        ' On this top datum the odd tracks run upward from the
                                        ' bottom edge.
                                        If Math.IEEERemainder(CDbl(TrackNumber), 2) <> 0 Then
                                            Dim XPos As Integer = CInt(PltLeft - ((TrackNumber + 1) * HeightOfTrack))
                                            OverlapPlateRight(Row, Plate, SinglePlateStruct.PriPlate, TrackNumber, PltRght, PltLeft, HeightOfTrack, SinglePlateStruct.PriPlate.Scale, False)
                                            ' Anchored at the bottom, with the trimmed stretch
                                            ' left at the bottom where this pass starts.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Y = CSng(PltBottom - WidthOfTrack)
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Width = CSng(HeightOfTrack)
                                            ' With PltBottom 700, WidthOfTrack 500 and
                                            ' DefectsNearEnd 50, the track spans Y 200 to 650.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Height = CSng(WidthOfTrack - DefectsNearEnd)
                                            Try
                                                Repeats = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ReDim Preserve SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Repeats)
                                            For Ns = 1 To Repeats
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).TrackNumber = TrackNumber + 1 Then
                                                    Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Ends
                                                    Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Start
                                                    CalcNotWidth = Ends - Start
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Width = CSng(HeightOfTrack)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Height = CSng(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.X = SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.X
                                                    ' Upward pass: measured from the bottom edge by
                                                    ' Ends.
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Y = CSng(PltBottom - (Ends * SinglePlateStruct.PriPlate.Scale))
                                                End If
                                            Next
                                        Else
                                            Dim XPos As Integer = CInt(PltLeft - ((TrackNumber + 1) * HeightOfTrack))
                                            OverlapPlateRight(Row, Plate, SinglePlateStruct.PriPlate, TrackNumber, PltRght, PltLeft, HeightOfTrack, SinglePlateStruct.PriPlate.Scale, False)
                                            ' Even tracks run down from the top edge and skip the
                                            ' trim there.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Y = CSng(PltTop + DefectsNearEnd)
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Width = CSng(HeightOfTrack)
                                            ' With PltTop 100, WidthOfTrack 500 and DefectsNearEnd
                                            ' 50, the track spans Y 150 to 600.
                                            SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.Height = CSng(WidthOfTrack - DefectsNearEnd)
                                            Try
                                                Repeats = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ReDim Preserve SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Repeats)
                                            For Ns = 1 To Repeats
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).TrackNumber = TrackNumber + 1 Then
                                                    Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Ends
                                                    Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(Ns).Start
                                                    CalcNotWidth = Ends - Start
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Width = CSng(HeightOfTrack)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Height = CSng(CalcNotWidth * SinglePlateStruct.PriPlate.Scale)
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.X = SinglePlateStruct.PriPlate.Track(TrackNumber).Rect.X
                                                    ' Measured downward from the top edge by Start.
                                                    SinglePlateStruct.PriPlate.Track(TrackNumber).Nots(Ns).Rect.Y = CSng(PltTop + (Start * SinglePlateStruct.PriPlate.Scale))
                                                End If
                                            Next
                                        End If
                                    Next
                            End Select
                            ' PltRght holds the screen left edge, keeping the screen
                            ' left-then-right order.
                            VerticalTransDefects(Row, Plate, PltRght, PltLeft, PltTop, PltBottom, CInt(HeightOfTrack), TankDatum)
                    End Select
            End Select
        Catch ex As Exception
            'do nothing, data is not complete
        End Try
        ' Runs after the Try whatever its outcome, so every call ends with a forced full garbage
        ' collection.
        GC.Collect()
    End Sub

End Class
