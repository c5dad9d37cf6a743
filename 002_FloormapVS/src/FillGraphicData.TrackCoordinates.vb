' Converts the track records of each plate in TankData into rectangles held in
' GraphicsData.DrawData, as one method of the partial FillGraphicData class. Source and target are
' matched by index alone: row m, plate i, track j and NotsArr entry n are written to Row(m),
' PlateArr(i), TrackArr(j) and NotArr(n). Every distance is multiplied by Common.CommonAtt.Scale
' and measured from the plate's PlateRect edges, so PlateRect must already hold the plate's
' position before this runs. Along-track position and length are worked out here. The helpers it
' calls receive the row and plate indexes together with edge values and TrackLen.
Imports SWExtendedXL
Imports System.Collections.Concurrent
Imports System.Drawing.Text


Partial Public Class FillGraphicData

    ''' <summary>
    ''' Lays out every plate in two passes. The first pass sizes each plate's TrackArr and every
    ''' track's NotArr. The second fills their rectangles from plate geometry, orientation, datum
    ''' corner and scan method, then places transverse defects. All sizing must finish before the
    ''' second pass, which writes into those arrays by index. Errors are swallowed at row, plate and
    ''' call level, so a bad record leaves its rectangles at their defaults instead of stopping the
    ''' map.
    ''' </summary>
    Private Sub FillTrackCoordinates()
        ' These locals live for the whole method rather than per plate. length, distfromstart and
        ' distfromend are passed to SetupTrackAndDefects for every plate of every row, and length
        ' is read again in the second pass to build TrackLen. Whatever length holds when the first
        ' pass ends is therefore the value the second pass uses for every plate.
        Dim length As Integer, distfromstart As Double, distfromend As Double, trlenLeft As Double, trlenRight As Double
        ' N counts TankData rows, but both passes index GraphicsData.DrawData.Row with the same m.
        ' If a drawing row is missing for a tank row, that row throws inside its Try and is
        ' skipped without a message.
        Dim N As Integer = TankData.Tank.Row.Length - 1
        ' l is the last PlateArr index of the current row and m is the row index. Both passes
        ' reuse them. Each pass resets l from PlateArr.Length before its plate loop, so a value
        ' left by the previous row or by the first pass is never read as a bound.
        Dim l As Integer, m As Integer
        ' l1 is the last NotsArr index of the current track and notIdx walks from 1 to it. Both
        ' live at method level, so every use reads NotsArr.Length afresh into l1 just before its
        ' loop instead of relying on a value left by an earlier track or plate.
        Dim l1 As Integer, notIdx As Integer
        ' First pass, sizing only. Rows are handled one after another, and each row's arrays are
        ' sized on their own, so a failure while sizing one row does not stop the rows after it
        ' from being sized.
        For m = 0 To N
            ' Catches a failure in reading the row itself, such as a DrawData row that is out of
            ' range or has no PlateArr, and moves straight on to the next m with nothing sized for
            ' this row.
            Try
                ' PlateArr sets the plate count, yet Plates(i) is read with the same index, so
                ' Plates needs at least as many entries as PlateArr. An exception for one plate
                ' leaves this Try at that plate, so the later plates of the row are never sized.
                l = GraphicsData.DrawData.Row(m).PlateArr.Length - 1
                ' With this inner Try around the plate loop, the row-level Try above only ever
                ' sees a failure in reading PlateArr.Length. Any exception from a plate, a track
                ' or a NotsArr lands here instead.
                Try
                    ' i indexes PlateArr here and Plates in TankData, and the second pass uses the
                    ' same i again, so the drawn plate i is always built from Plates(i) of the
                    ' same row within this method.
                    For i = 0 To l
                        ' Called before the ReDim below for the same plate, so any TrackArr this
                        ' call leaves on the plate is replaced by a fresh one.
                        SetupTrackAndDefects(m, i, length, distfromstart, distfromend, Common.CommonAtt.DefectLength, Common.CommonAtt.DefectWidth, Common.CommonAtt.Scale)
                        ' With NoOfTracks = 0, j is -1. ReDim to -1 gives an empty array, and the
                        ' inner loop does not run.
                        Dim j = TankData.Tank.Row(m).Plates(i).NoOfTracks - 1
                        ' ReDim without Preserve means no rectangle from an earlier layout
                        ' survives. TrackArr's length equals NoOfTracks, and the Raster loops
                        ' below use it as their bound.
                        ReDim GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j)
                        ' x runs over the freshly sized TrackArr and reads Track(x) by the same
                        ' index, so Track needs at least NoOfTracks entries. If Track is shorter,
                        ' the tracks before the short index already have their NotArr, and the
                        ' tracks from that index on are left without a sized NotArr.
                        For x = 0 To j
                            ' b is the upper bound for NotArr, so NotArr and NotsArr share indexes
                            ' and notIdx addresses both in the second pass.
                            Dim b As Integer
                            If TankData.Tank.Row(m).Plates(i).Track(x).NotsArr IsNot Nothing Then
                                Try
                                    b = TankData.Tank.Row(m).Plates(i).Track(x).NotsArr.Length - 1
                                Catch ex As Exception
                                    b = 0
                                End Try
                            Else
                                ' With no NotsArr the track still gets one NotArr entry, at index
                                ' 0. The second pass only writes from index 1 upward, so this
                                ' entry keeps its default rectangle.
                                b = 0
                            End If
                            ' Example: a NotsArr with 3 entries gives b = 2 and NotArr(0..2). An
                            ' empty NotsArr gives b = -1 and an empty NotArr. NotArr(0) is never
                            ' positioned in this method, because NotsArr(0) is used to shorten the
                            ' track instead.
                            ReDim GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(x).NotArr(b)
                        Next
                    Next
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try
        Next
        ' Second pass. Lines up to the inner Try are outside it, so an exception while reading
        ' Plates(i) here ends the whole row, not just this plate.
        For m = 0 To N
            ' Catches a failure in reading this row's PlateArr. In that case the whole row, with
            ' all its plates, keeps the rectangles it had after the first pass.
            Try
                ' The plate count again comes from PlateArr, not from Plates, exactly as in the
                ' first pass, so both passes visit the same set of plate indexes for this row.
                l = GraphicsData.DrawData.Row(m).PlateArr.Length - 1
                For i = 0 To l
                    ' Nothing in this pass assigns length, so every plate starts from the same
                    ' value, whatever it held after the first pass. TrackLen is the size across
                    ' the track in drawing units: the height of a horizontal track, the width of a
                    ' vertical one.
                    Dim TrackLen As Double = length * Common.CommonAtt.Scale
                    ' A non-zero FloormapDataWidth replaces length. Example: length 100,
                    ' FloormapDataWidth 80 and Scale 0.5 give TrackLen 40 instead of 50. When the
                    ' two are equal the result is 50 either way, so zero is the only value that
                    ' actually falls back to length.
                    If Not (TankData.Tank.Row(m).Plates(i).FloormapDataWidth = 0) AndAlso Not (TankData.Tank.Row(m).Plates(i).FloormapDataWidth = length) Then
                        ' FloormapDataWidth is scaled the same way as length. Example:
                        ' FloormapDataWidth 120 at Scale 0.25 gives TrackLen 30, used as the
                        ' across size of every track and not rectangle of this plate.
                        TrackLen = TankData.Tank.Row(m).Plates(i).FloormapDataWidth * Common.CommonAtt.Scale
                    End If
                    ' k is the last track index. Fixed loops use it and Raster loops use
                    ' TrackArr's length, and the two agree when the first pass sized this plate.
                    Dim k = TankData.Tank.Row(m).Plates(i).NoOfTracks - 1
                    ' From here on, an exception skips only the rest of this plate. Rectangles
                    ' already set for its earlier tracks are kept.
                    Try
                        ' A Nothing orientation throws at the ToUpper call below. The catch at the
                        ' end of this Try then skips the plate with its rectangles unset.
                        Dim orientation As String = TankData.Tank.Row(m).Plates(i).PlateOrientation
                        ' The corner values are read from PlateRect and rounded with CInt: dlx
                        ' from Left, dly from Bottom, dry from Right and drx from Top. Expressions
                        ' below such as dry - trlen and drx + offset therefore measure from the
                        ' right and top edges.
                        Dim dly As Integer = 0, dlx As Integer = 0, drx As Integer = 0, dry As Integer = 0, j As Integer = 0
                        ' CInt rounds to the nearest integer and takes halves to the even value,
                        ' so a Left of 100.5 becomes 100 and 101.5 becomes 102. Every track and
                        ' not position derived from these corners inherits that rounding, while
                        ' not offsets added to them later are not rounded.
                        dlx = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Left)
                        dly = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Bottom)
                        dry = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Right)
                        drx = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Top)
                        ' Upper-casing here means a lower-case "h" or "v" selects the same case as
                        ' "H" or "V". The value must not be Nothing, as the ToUpper call needs an
                        ' instance.
                        orientation = orientation.ToUpper()
                        ' Only the "H" and "V" cases lay anything out. Any other value leaves the
                        ' plate's tracks at their first-pass defaults, and no transverse defects
                        ' are placed for it.
                        Select Case orientation
                            ' Horizontal plate: tracks are rows. Width runs along the track from
                            ' trlen, and Height is TrackLen. This method sets Rect.X but never
                            ' Rect.Y, so Rect.Y keeps the default from the first-pass ReDim unless
                            ' OverlapPlateBottom or OverlapPlateTop writes it. B datums call
                            ' OverlapPlateBottom and T datums OverlapPlateTop. L datums align
                            ' Fixed tracks to the left edge, R datums to the right.
                            Case "H"
                                ' TankDatum is turned into text and upper-cased on the next line,
                                ' so "bl" and "BL" select the same corner case below. The four
                                ' cases compare against exact two-letter strings, so any
                                ' surrounding spaces make the datum match none of them.
                                Dim strdtm As String = TankData.Tank.Row(m).Plates(i).TankDatum.ToString()
                                strdtm = strdtm.ToUpper()
                                ' Only "Fixed" and "Raster" lay out tracks. Any other scan method
                                ' places no track rectangles but still reaches the
                                ' transverse-defect calls.
                                Dim strScanMethod As String = TankData.Tank.Row(m).Plates(i).ScanMethod.ToString()
                                strScanMethod.ToUpper()
                                ' The first letter of the datum, B or T, chooses between
                                ' OverlapPlateBottom and OverlapPlateTop for every track. The
                                ' second letter, L or R, chooses whether Fixed tracks start at dlx
                                ' or end at dry, and sets the side that even Raster tracks start
                                ' from.
                                Select Case strdtm
                                    Case "BL"
                                        Select Case strScanMethod
                                            ' Fixed: every track is aligned to the left edge.
                                            Case "Fixed"
                                                ' Fixed is bounded by k, taken from NoOfTracks, not
                                                ' by TrackArr's length. If TrackArr is shorter,
                                                ' writing TrackArr(j) throws, and the plate-level
                                                ' catch ends this plate with the tracks before j
                                                ' already placed.
                                                For j = 0 To k

                                                    ' Declared inside the loop without starting values.
                                                    ' Every path below assigns all three before they are
                                                    ' read, through the Nothing branch, the Try or the
                                                    ' catch, so no value carries over from the previous
                                                    ' track.
                                                    Dim NotsEnd As Integer
                                                    Dim NotsStart As Integer
                                                    Dim NotsLen As Integer
                                                    ' NotsArr(0) is not drawn as its own rectangle. Its
                                                    ' length (Ends - Start) is cut from the track at the
                                                    ' edge the track is aligned to, and Start matters
                                                    ' only through that difference. A Nothing array, or
                                                    ' one whose entry 0 cannot be read, counts as no
                                                    ' cut.
                                                    If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr Is Nothing Then
                                                        NotsEnd = 0
                                                        NotsStart = 0
                                                        NotsLen = 0
                                                    Else
                                                        Try
                                                            NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Ends
                                                            NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Start
                                                            ' Example: Start 20 and Ends 50 give NotsLen 30. If
                                                            ' Ends is below Start the length is negative, and
                                                            ' the track grows by that amount instead of
                                                            ' shrinking.
                                                            NotsLen = NotsEnd - NotsStart
                                                        Catch ex As Exception
                                                            NotsEnd = 0
                                                            NotsStart = 0
                                                            NotsLen = 0
                                                        End Try
                                                    End If
                                                    ' CInt rounds halves to even. NotsLen 25 at Scale
                                                    ' 0.5 is 12.5 and becomes 12, while NotsLen 30 at
                                                    ' Scale 0.25 is 7.5 and becomes 8.
                                                    Dim ScaledNotsLen As Integer = CInt(NotsLen * Common.CommonAtt.Scale)
                                                    ' trlen is the scaled track length rounded by CInt.
                                                    ' Example: Length 401 at Scale 0.5 is 200.5 and
                                                    ' becomes 200, while Length 403 gives 201.5 and
                                                    ' becomes 202. A track Length of 0 gives trlen 0, so
                                                    ' Width becomes the negated cut.
                                                    Dim trlen As Integer = CInt(TankData.Tank.Row(m).Plates(i).Track(j).Length * Common.CommonAtt.Scale)
                                                    ' Re-read before each track, so any change to
                                                    ' PlateRect made while the previous track was placed
                                                    ' is picked up here. dry and drx are not re-read in
                                                    ' this loop and keep the values read before the
                                                    ' orientation Select.
                                                    dlx = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Left)
                                                    dly = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Bottom)
                                                    ' Example: dlx 100, trlen 200 and cut 15 give X 115
                                                    ' and Width 185. The right end stays at 300 = dlx +
                                                    ' trlen.
                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.X = dlx + ScaledNotsLen
                                                    Dim yPos As Integer = CInt(dly - (j + 1) * TrackLen)
                                                    ' Called after this track's X is set and before its
                                                    ' Width and Height are written. It is given the
                                                    ' plate, the track index j, drx and dly (the top and
                                                    ' bottom edges), TrackLen and Scale.
                                                    OverlapPlateBottom(m, i, GraphicsData.DrawData.Row(m).PlateArr(i), j, drx, dly, TrackLen, Common.CommonAtt.Scale)
                                                    ' Width is the rounded scaled length minus the
                                                    ' rounded cut. Both are Integers, so the subtraction
                                                    ' is exact before CSng converts it. A cut longer
                                                    ' than the track gives a negative Width: trlen 100
                                                    ' with a cut of 120 gives -20.
                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Width = CSng(trlen - ScaledNotsLen)
                                                    ' Every track of the plate gets the same Height, the
                                                    ' TrackLen worked out once per plate before the
                                                    ' orientation Select, whatever that track's own
                                                    ' length or cut is.
                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Height = TrackLen
                                                    If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr IsNot Nothing Then
                                                        Try
                                                            ' l1 becomes the last index of NotsArr. With a
                                                            ' single entry it is 0 and the loop below does not
                                                            ' run, because entry 0 was already used as the track
                                                            ' cut.
                                                            l1 = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr.Length - 1
                                                        Catch ex As Exception
                                                            ' Skips only this track's not rectangles. Its own
                                                            ' rectangle is already set, and the loop goes on
                                                            ' with the next j.
                                                            Continue For
                                                        End Try
                                                        ' Starts at 1 because entry 0 was already used for
                                                        ' the track cut above. NotArr slots that are not
                                                        ' written here keep their default rectangle from the
                                                        ' first pass.
                                                        For notIdx = 1 To l1
                                                            ' TrackNumber is compared with j + 1, so it is
                                                            ' one-based: track index 0 matches TrackNumber 1. An
                                                            ' entry that names another track is skipped.
                                                            If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).TrackNumber = (j + 1) Then
                                                                ' NotsEnd, NotsStart and NotsLen are overwritten
                                                                ' with this entry's values. The track cut from entry
                                                                ' 0 was already taken into ScaledNotsLen and used
                                                                ' for X and Width, so those lines must stay before
                                                                ' this loop.
                                                                NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Ends
                                                                NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Start
                                                                NotsLen = NotsEnd - NotsStart
                                                                ' Not rounded, unlike the CInt cut above. With
                                                                ' NotsLen 25 and Scale 0.5 this width is 12.5, where
                                                                ' the track cut used 12.
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Width = NotsLen * Common.CommonAtt.Scale
                                                                ' Height matches the track's Height, so each not
                                                                ' rectangle covers the full across size of its
                                                                ' track, and only its X and Width mark where it lies
                                                                ' along the track.
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Height = TrackLen
                                                                ' Measured from the plate's left edge, independent
                                                                ' of the track cut. Example: dlx 100, Start 40, Ends
                                                                ' 70 and Scale 0.5 give X 120 and Width 15.
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.X = dlx + NotsStart * Common.CommonAtt.Scale
                                                                ' Copies the Y the track has at this point. For
                                                                ' horizontal plates Rect.Y is written only by the
                                                                ' OverlapPlate call, if at all, so this line must
                                                                ' stay after that call for the same track.
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Y = GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Y
                                                            End If
                                                        Next
                                                    End If

                                                Next
                                            ' Raster: tracks alternate direction. Even j (0, 2,
                                            ' ...) are aligned to the left edge as in Fixed, and
                                            ' odd j to the right edge.
                                            Case "Raster"
                                                ' Raster takes its bound from TrackArr rather than
                                                ' from k. If TrackArr is Nothing, reading its Length
                                                ' throws and the plate-level catch skips the whole
                                                ' plate, leaving no track of it placed.
                                                For j = 0 To GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr.Length - 1
                                                    Dim NotsEnd As Integer
                                                    Dim NotsStart As Integer
                                                    Dim NotsLen As Integer
                                                    ' There is no Nothing check here. A Nothing NotsArr
                                                    ' throws on the first read, and the catch gives the
                                                    ' same zeros as the explicit check in the other
                                                    ' cases.
                                                    Try
                                                        NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Ends
                                                        NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Start
                                                        NotsLen = NotsEnd - NotsStart
                                                    Catch ex As Exception
                                                        NotsEnd = 0
                                                        NotsStart = 0
                                                        NotsLen = 0
                                                    End Try
                                                    ' Rounded with CInt as in the Fixed case. Example:
                                                    ' NotsLen 45 at Scale 0.5 is 22.5, which becomes 22,
                                                    ' so the track loses 22 drawing units.
                                                    Dim ScaledNotsLen As Integer = CInt(NotsLen * Common.CommonAtt.Scale)
                                                    ' Track(j) is read by the TrackArr index, so Track
                                                    ' needs at least as many entries as TrackArr. A
                                                    ' shorter Track throws here, and the plate-level
                                                    ' catch ends the plate with the earlier tracks
                                                    ' already placed.
                                                    Dim trlen As Integer = CInt(TankData.Tank.Row(m).Plates(i).Track(j).Length * Common.CommonAtt.Scale)
                                                    ' IEEERemainder gives 0 for even j and 1 or -1 for
                                                    ' odd j (j = 1 gives 1, j = 3 gives -1). The test
                                                    ' must stay "not zero". Comparing with 1 would send
                                                    ' j = 3, 7, ... down the even branch.
                                                    Dim n1 As Double = System.Math.IEEERemainder(j, 2)
                                                    ' With three tracks, j = 0 and j = 2 start at dlx
                                                    ' plus their cut while j = 1 ends at dry, so
                                                    ' neighbouring rows run from opposite edges across
                                                    ' the plate.
                                                    If Not (n1 = 0) Then
                                                        ' Right-aligned: X is dry - trlen and the cut comes
                                                        ' off the width, so the gap lies at the right end.
                                                        ' Example: dry 500, trlen 200 and cut 15 give X 300
                                                        ' and Width 185, ending at 485.
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.X = dry - trlen
                                                        Dim yPos As Integer = CInt(dly - (j + 1) * TrackLen)
                                                        ' The corner values passed here are those read
                                                        ' before the orientation Select, because BL Raster
                                                        ' does not re-read PlateRect for each track as BL
                                                        ' Fixed does.
                                                        OverlapPlateBottom(m, i, GraphicsData.DrawData.Row(m).PlateArr(i), j, drx, dly, TrackLen, Common.CommonAtt.Scale)
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Width = CSng(trlen - ScaledNotsLen)
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Height = TrackLen
                                                        If Not (TankData.Tank.Row(m).Plates(i).Track(j).NotsArr Is Nothing) Then
                                                            Try
                                                                l1 = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr.Length - 1
                                                            Catch ex As Exception
                                                                Continue For
                                                            End Try
                                                            For notIdx = 1 To l1
                                                                ' Reading an entry here is not guarded by its own
                                                                ' Try. An exception ends this plate at the
                                                                ' plate-level catch, so later tracks of the plate
                                                                ' stay unplaced and FillHorTrans is not reached for
                                                                ' it.
                                                                If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).TrackNumber = j + 1 Then
                                                                    NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Ends
                                                                    NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Start
                                                                    NotsLen = NotsEnd - NotsStart
                                                                    ' Width uses the scaled span without rounding.
                                                                    ' Example: Start 33 and Ends 48 at Scale 0.5 give a
                                                                    ' Width of 7.5, whereas the track cut for the same
                                                                    ' span would be rounded to 8.
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Width = NotsLen * Common.CommonAtt.Scale
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Height = TrackLen
                                                                    ' Measured back from the right edge using Ends, so
                                                                    ' Ends gives the left side. Example: dry 500, Start
                                                                    ' 40, Ends 70 and Scale 0.5 give X 465 and Width 15,
                                                                    ' covering 465 to 480.
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.X = dry - NotsEnd * Common.CommonAtt.Scale
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Y = GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Y
                                                                End If
                                                            Next
                                                        End If
                                                    Else
                                                        ' Even tracks are left-aligned, with the cut at the
                                                        ' left as in the Fixed case.
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.X = dlx + ScaledNotsLen
                                                        Dim yPos As Integer = CInt(dly - (j + 1) * TrackLen)
                                                        ' Same OverlapPlateBottom call and arguments as the
                                                        ' odd branch; between the two branches only the X
                                                        ' written before it and the edge the not offsets are
                                                        ' measured from differ.
                                                        OverlapPlateBottom(m, i, GraphicsData.DrawData.Row(m).PlateArr(i), j, drx, dly, TrackLen, Common.CommonAtt.Scale)
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Width = CSng(trlen - ScaledNotsLen)
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Height = TrackLen
                                                        If Not (TankData.Tank.Row(m).Plates(i).Track(j).NotsArr Is Nothing) Then
                                                            Try
                                                                l1 = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr.Length - 1
                                                            Catch ex As Exception
                                                                Continue For
                                                            End Try
                                                            For notIdx = 1 To l1
                                                                If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).TrackNumber = j + 1 Then
                                                                    NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Ends
                                                                    NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Start
                                                                    NotsLen = NotsEnd - NotsStart
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Width = NotsLen * Common.CommonAtt.Scale
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Height = TrackLen
                                                                    ' Left-aligned track, so the offset is measured from
                                                                    ' dlx using Start.
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.X = dlx + NotsStart * Common.CommonAtt.Scale
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Y = GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Y
                                                                End If
                                                            Next
                                                        End If
                                                    End If
                                                Next
                                        End Select
                                        ' Runs after all tracks of this plate, with dlx, dry, drx
                                        ' and dly as last read from PlateRect. A failure here is
                                        ' swallowed, and the track rectangles above are kept.
                                        Try
                                            FillHorTrans(m, i, dlx, dry, drx, dly, TrackLen, strdtm)
                                        Catch ex As Exception
                                        End Try
                                    ' BR: Fixed tracks are aligned to the right edge, with
                                    ' OverlapPlateBottom as for BL.
                                    Case "BR"
                                        Select Case strScanMethod
                                            Case "Fixed"
                                                ' Bounded by k like BL Fixed. Since every track here
                                                ' ends at the right edge, the not rectangles below
                                                ' are measured back from dry using Ends rather than
                                                ' forward from dlx.
                                                For j = 0 To k
                                                    Dim NotsEnd As Integer
                                                    Dim NotsStart As Integer
                                                    Dim NotsLen As Integer
                                                    If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr Is Nothing Then
                                                        NotsEnd = 0
                                                        NotsStart = 0
                                                        NotsLen = 0
                                                    Else
                                                        Try
                                                            NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Ends
                                                            NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Start
                                                            NotsLen = NotsEnd - NotsStart
                                                        Catch ex As Exception
                                                            NotsEnd = 0
                                                            NotsStart = 0
                                                            NotsLen = 0
                                                        End Try
                                                    End If
                                                    Dim ScaledNotsLen As Integer = CInt(NotsLen * Common.CommonAtt.Scale)
                                                    Dim trlen As Integer = CInt(TankData.Tank.Row(m).Plates(i).Track(j).Length * Common.CommonAtt.Scale)
                                                    ' Re-read on every track from the same PlateRect.
                                                    ' After the loop, these are the values passed to
                                                    ' FillHorTrans.
                                                    dry = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Right)
                                                    dly = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Bottom)
                                                    drx = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Top)
                                                    ' Example: dry 600, trlen 250 and a cut of 10 give X
                                                    ' 350 and Width 240, so the track stops at 590, ten
                                                    ' units short of the right edge. Unlike BL,
                                                    ' OverlapPlateBottom runs after Width and Height are
                                                    ' written here.
                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Width = CSng(trlen - ScaledNotsLen)
                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Height = TrackLen
                                                    ' Right-aligned as for BL Raster odd tracks: X stays
                                                    ' at dry - trlen, and the cut shortens the track at
                                                    ' the right end. Width is set before X, which makes
                                                    ' no difference because the fields are independent.
                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.X = dry - trlen
                                                    Dim yPos As Integer = CInt(dly - (j + 1) * TrackLen)
                                                    OverlapPlateBottom(m, i, GraphicsData.DrawData.Row(m).PlateArr(i), j, drx, dly, TrackLen, Common.CommonAtt.Scale)
                                                    If (Not TankData.Tank.Row(m).Plates(i).Track(j).NotsArr Is Nothing) AndAlso (Not TankData.Tank.Row(m).Plates(i).Track(j).NotsArr Is Nothing) Then
                                                        Try
                                                            l1 = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr.Length - 1
                                                        Catch ex As Exception
                                                            Continue For
                                                        End Try
                                                        ' Entries from index 1 upward, as in BL Fixed. Only
                                                        ' those whose TrackNumber is j + 1 are placed; the
                                                        ' rest keep their first-pass default.
                                                        For notIdx = 1 To l1
                                                            If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).TrackNumber = j + 1 Then
                                                                NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Ends
                                                                NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Start
                                                                NotsLen = NotsEnd - NotsStart
                                                                ' Example for this right-aligned track: dry 600,
                                                                ' Start 10, Ends 30 and Scale 1 give X 570 and Width
                                                                ' 20, so the not covers 570 to 590.
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Width = NotsLen * Common.CommonAtt.Scale
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Height = TrackLen
                                                                ' Measured back from the right edge using Ends,
                                                                ' matching the right-aligned track.
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.X = dry - NotsEnd * Common.CommonAtt.Scale
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Y = GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Y
                                                            End If
                                                        Next
                                                    End If
                                                Next
                                            ' BR Raster mirrors BL: even j are aligned to the
                                            ' right edge and odd j to the left.
                                            Case "Raster"
                                                ' Bound from TrackArr like the other Raster loops;
                                                ' an empty TrackArr places nothing, and only the
                                                ' FillHorTrans calls run for this plate.
                                                For j = 0 To GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr.Length - 1
                                                    Dim NotsEnd As Integer
                                                    Dim NotsStart As Integer
                                                    Dim NotsLen As Integer
                                                    ' Unlike BL Raster, this loop tests for Nothing
                                                    ' before reading entry 0. The result is the same
                                                    ' three zeros either way, so the cut is 0 when no
                                                    ' NotsArr exists.
                                                    If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr Is Nothing Then
                                                        NotsEnd = 0
                                                        NotsStart = 0
                                                        NotsLen = 0
                                                    Else
                                                        Try
                                                            NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Ends
                                                            NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Start
                                                            NotsLen = NotsEnd - NotsStart
                                                        Catch ex As Exception
                                                            NotsEnd = 0
                                                            NotsStart = 0
                                                            NotsLen = 0
                                                        End Try
                                                    End If
                                                    Dim ScaledNotsLen As Integer = CInt(NotsLen * Common.CommonAtt.Scale)
                                                    Dim trlen As Integer = CInt(TankData.Tank.Row(m).Plates(i).Track(j).Length * Common.CommonAtt.Scale)
                                                    ' All four corner values are refreshed on every
                                                    ' track here, so the FillHorTrans calls after the
                                                    ' loop receive the values read for the last track
                                                    ' rather than those read before the orientation
                                                    ' Select.
                                                    dlx = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Left)
                                                    dly = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Bottom)
                                                    dry = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Right)
                                                    drx = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Top)
                                                    ' Same parity test as in BL Raster: a non-zero
                                                    ' result means odd j.
                                                    Dim n1 As Double = System.Math.IEEERemainder(j, 2)
                                                    If Not (n1 = 0) Then
                                                        ' Odd tracks here are left-aligned, the reverse of
                                                        ' BL Raster.
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.X = dlx + ScaledNotsLen
                                                        Dim yPos As Integer = CInt(dly - (j + 1) * TrackLen)
                                                        ' Both parity branches make the same
                                                        ' OverlapPlateBottom call with the same arguments;
                                                        ' they differ only in X and in the side the not
                                                        ' offsets are measured from.
                                                        OverlapPlateBottom(m, i, GraphicsData.DrawData.Row(m).PlateArr(i), j, drx, dly, TrackLen, Common.CommonAtt.Scale)
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Width = CSng(trlen - ScaledNotsLen)
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Height = TrackLen
                                                        If Not (TankData.Tank.Row(m).Plates(i).Track(j).NotsArr Is Nothing) Then
                                                            Try
                                                                l1 = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr.Length - 1
                                                            Catch ex As Exception
                                                                ' Jumps to the shared block below, which reads the
                                                                ' length again. If that read fails too, the loop
                                                                ' moves to the next track.
                                                                GoTo SkipNots
                                                            End Try
                                                            For notIdx = 1 To l1
                                                                If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).TrackNumber = j + 1 Then
                                                                    NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Ends
                                                                    NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Start
                                                                    NotsLen = NotsEnd - NotsStart
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Width = NotsLen * Common.CommonAtt.Scale
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Height = TrackLen
                                                                    ' Odd tracks here are left-aligned, so Start counts
                                                                    ' from dlx. Example: dlx 100, Start 60 and Scale 0.5
                                                                    ' give X 130.
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.X = dlx + NotsStart * Common.CommonAtt.Scale
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Y = GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Y
                                                                End If
                                                            Next
                                                        End If
                                                    Else
                                                        ' Even tracks are right-aligned. This branch places
                                                        ' no not rectangles; the shared block below does
                                                        ' that.
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.X = dry - trlen
                                                        Dim yPos As Integer = CInt(dly - (j + 1) * TrackLen)
                                                        OverlapPlateBottom(m, i, GraphicsData.DrawData.Row(m).PlateArr(i), j, drx, dly, TrackLen, Common.CommonAtt.Scale)
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Width = CSng(trlen - ScaledNotsLen)
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Height = TrackLen
                                                    End If
' Target of the GoTo in the odd branch. It sits inside the loop body, so the jump stays within the
' same track j, and n1 still holds that track's parity.
SkipNots:
                                                    ' Every track reaches this block, whatever its
                                                    ' parity. For even tracks this is the only place
                                                    ' their not rectangles are set. For odd tracks it
                                                    ' writes the same values the branch above already
                                                    ' wrote. n1 picks the X side so that it matches the
                                                    ' track's alignment.
                                                    If Not (TankData.Tank.Row(m).Plates(i).Track(j).NotsArr Is Nothing) Then
                                                        Try
                                                            l1 = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr.Length - 1
                                                        Catch ex As Exception
                                                            ' A failed length read here moves on to the next
                                                            ' track after this track's rectangle, and for odd
                                                            ' tracks its branch's not rectangles, are already
                                                            ' set.
                                                            Continue For
                                                        End Try
                                                        For notIdx = 1 To l1
                                                            If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).TrackNumber = j + 1 Then
                                                                NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Ends
                                                                NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Start
                                                                NotsLen = NotsEnd - NotsStart
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Width = NotsLen * Common.CommonAtt.Scale
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Height = TrackLen
                                                                ' Odd tracks are left-aligned, so Start is measured
                                                                ' from dlx. Even tracks are right-aligned, so Ends
                                                                ' is measured back from dry.
                                                                If Not (n1 = 0) Then
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.X = dlx + NotsStart * Common.CommonAtt.Scale
                                                                Else
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.X = dry - NotsEnd * Common.CommonAtt.Scale
                                                                End If
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Y = GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Y
                                                            End If
                                                        Next
                                                    End If
                                                Next
                                        End Select
                                        Try
                                            FillHorTrans(m, i, dlx, dry, drx, dly, TrackLen, strdtm)
                                        Catch ex As Exception
                                        End Try
                                    ' TL: Fixed tracks are aligned to the left edge like BL, but
                                    ' call OverlapPlateTop instead of OverlapPlateBottom.
                                    Case "TL"
                                        Select Case strScanMethod
                                            Case "Fixed"
                                                For j = 0 To k
                                                    Dim NotsEnd As Integer
                                                    Dim NotsStart As Integer
                                                    Dim NotsLen As Integer
                                                    If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr Is Nothing Then
                                                        NotsEnd = 0
                                                        NotsStart = 0
                                                        NotsLen = 0
                                                    Else
                                                        Try
                                                            NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Ends
                                                            NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Start
                                                            NotsLen = NotsEnd - NotsStart
                                                        Catch ex As Exception
                                                            NotsEnd = 0
                                                            NotsStart = 0
                                                            NotsLen = 0
                                                        End Try
                                                    End If
                                                    Dim ScaledNotsLen As Integer = CInt(NotsLen * Common.CommonAtt.Scale)
                                                    Dim trlen As Integer = CInt(TankData.Tank.Row(m).Plates(i).Track(j).Length * Common.CommonAtt.Scale)
                                                    ' Only dlx and dly are refreshed per track. drx,
                                                    ' passed to OverlapPlateTop, keeps the value read
                                                    ' before the orientation Select.
                                                    dlx = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Left)
                                                    dly = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Bottom)
                                                    ' Example: dlx 50, trlen 160 and a cut of 0 give X
                                                    ' 50 and Width 160. A track with no NotsArr
                                                    ' therefore spans its full scaled length from the
                                                    ' left edge.
                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.X = dlx + ScaledNotsLen
                                                    Dim yPos As Integer = CInt(drx + j * TrackLen)
                                                    ' OverlapPlateTop gets the same argument list as
                                                    ' OverlapPlateBottom in the B cases, drx and dly
                                                    ' among them; only the helper called differs between
                                                    ' the T and B datums.
                                                    OverlapPlateTop(m, i, GraphicsData.DrawData.Row(m).PlateArr(i), j, drx, dly, TrackLen, Common.CommonAtt.Scale)
                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Width = CSng(trlen - ScaledNotsLen)
                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Height = TrackLen
                                                    If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr IsNot Nothing Then
                                                        Try
                                                            l1 = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr.Length - 1
                                                        Catch ex As Exception
                                                            Continue For
                                                        End Try
                                                        For notIdx = 1 To l1
                                                            If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).TrackNumber = j + 1 Then
                                                                NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Ends
                                                                NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Start
                                                                NotsLen = NotsEnd - NotsStart
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Width = NotsLen * Common.CommonAtt.Scale
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Height = TrackLen
                                                                ' Left-aligned track, so Start counts from dlx.
                                                                ' Example: dlx 50, Start 20 and Scale 0.5 give X 60.
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.X = dlx + NotsStart * Common.CommonAtt.Scale
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Y = GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Y
                                                            End If
                                                        Next
                                                    End If
                                                Next
                                            ' TL Raster alternates like BL: even j from the left
                                            ' edge, odd j from the right.
                                            Case "Raster"
                                                ' Bound from TrackArr; with NoOfTracks 0 in the
                                                ' first pass TrackArr is empty and the loop does not
                                                ' run.
                                                For j = 0 To GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr.Length - 1
                                                    Dim NotsEnd As Integer
                                                    Dim NotsStart As Integer
                                                    Dim NotsLen As Integer
                                                    If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr Is Nothing Then
                                                        NotsEnd = 0
                                                        NotsStart = 0
                                                        NotsLen = 0
                                                    Else
                                                        Try
                                                            NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Ends
                                                            NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Start
                                                            NotsLen = NotsEnd - NotsStart
                                                        Catch ex As Exception
                                                            NotsEnd = 0
                                                            NotsStart = 0
                                                            NotsLen = 0
                                                        End Try
                                                    End If
                                                    Dim ScaledNotsLen As Integer = CInt(NotsLen * Common.CommonAtt.Scale)
                                                    Dim trlen As Integer = CInt(TankData.Tank.Row(m).Plates(i).Track(j).Length * Common.CommonAtt.Scale)
                                                    ' All four corner values are re-read on every track
                                                    ' here, unlike BL Raster, so FillHorTrans receives
                                                    ' the values read for the last track.
                                                    dlx = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Left)
                                                    dly = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Bottom)
                                                    dry = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Right)
                                                    drx = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Top)
                                                    Dim n1 As Double = System.Math.IEEERemainder(j, 2)
                                                    If Not (n1 = 0) Then
                                                        ' Example: dry 720 and trlen 300 give X 420. A cut
                                                        ' of 30 leaves Width 270, so the track ends at 690.
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.X = dry - trlen
                                                        Dim yPos As Integer = CInt(drx + j * TrackLen)
                                                        OverlapPlateTop(m, i, GraphicsData.DrawData.Row(m).PlateArr(i), j, drx, dly, TrackLen, Common.CommonAtt.Scale)
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Width = CSng(trlen - ScaledNotsLen)
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Height = TrackLen
                                                        If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr IsNot Nothing Then
                                                            Try
                                                                l1 = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr.Length - 1
                                                            Catch ex As Exception
                                                                Continue For
                                                            End Try
                                                            For notIdx = 1 To l1
                                                                If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).TrackNumber = j + 1 Then
                                                                    NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Ends
                                                                    NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Start
                                                                    NotsLen = NotsEnd - NotsStart
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Width = NotsLen * Common.CommonAtt.Scale
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Height = TrackLen
                                                                    ' Odd tracks are right-aligned, so Ends is measured
                                                                    ' back from dry.
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.X = dry - NotsEnd * Common.CommonAtt.Scale
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Y = GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Y
                                                                End If
                                                            Next
                                                        End If
                                                    Else
                                                        ' Even tracks are left-aligned, with the cut at the
                                                        ' left as in the Fixed case.
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.X = dlx + ScaledNotsLen
                                                        ' Takes the same arguments as the odd branch's
                                                        ' OverlapPlateTop call, made after this track's X
                                                        ' has been set from dlx and the cut.
                                                        OverlapPlateTop(m, i, GraphicsData.DrawData.Row(m).PlateArr(i), j, drx, dly, TrackLen, Common.CommonAtt.Scale)
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Width = CSng(trlen - ScaledNotsLen)
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Height = TrackLen
                                                        If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr IsNot Nothing Then
                                                            Try
                                                                l1 = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr.Length - 1
                                                            Catch ex As Exception
                                                                Continue For
                                                            End Try
                                                            For notIdx = 1 To l1
                                                                If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).TrackNumber = j + 1 Then
                                                                    NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Ends
                                                                    NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Start
                                                                    NotsLen = NotsEnd - NotsStart
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Width = NotsLen * Common.CommonAtt.Scale
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Height = TrackLen
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.X = dlx + NotsStart * Common.CommonAtt.Scale
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Y = GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Y
                                                                End If
                                                            Next
                                                        End If
                                                    End If
                                                Next
                                        End Select
                                        Try
                                            FillHorTrans(m, i, dlx, dry, drx, dly, TrackLen, strdtm)
                                        Catch ex As Exception
                                        End Try
                                    ' TR: Fixed tracks are aligned to the right edge, with
                                    ' OverlapPlateTop. This case has no FillHorTrans call of its
                                    ' own; the call after the datum Select covers it.
                                    Case "TR"
                                        Select Case strScanMethod
                                            Case "Fixed"
                                                ' Bounded by k. With NoOfTracks 0, k is -1, the loop
                                                ' does not run, and only the FillHorTrans call after
                                                ' the datum Select touches this plate.
                                                For j = 0 To k
                                                    Dim NotsEnd As Integer
                                                    Dim NotsStart As Integer
                                                    Dim NotsLen As Integer
                                                    If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr Is Nothing Then
                                                        NotsEnd = 0
                                                        NotsStart = 0
                                                        NotsLen = 0
                                                    Else
                                                        Try
                                                            NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Ends
                                                            NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Start
                                                            NotsLen = NotsEnd - NotsStart
                                                        Catch ex As Exception
                                                            NotsEnd = 0
                                                            NotsStart = 0
                                                            NotsLen = 0
                                                        End Try
                                                    End If
                                                    Dim ScaledNotsLen As Integer = CInt(NotsLen * Common.CommonAtt.Scale)
                                                    Dim trlen As Integer = CInt(TankData.Tank.Row(m).Plates(i).Track(j).Length * Common.CommonAtt.Scale)
                                                    ' dlx, dly and dry are refreshed per track but drx
                                                    ' is not, so OverlapPlateTop and the later
                                                    ' FillHorTrans receive the drx read before the
                                                    ' orientation Select.
                                                    dlx = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Left)
                                                    dly = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Bottom)
                                                    dry = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Right)
                                                    ' Example: dry 900 and trlen 400 give X 500. A cut
                                                    ' of 25 makes Width 375, so the track ends at 875.
                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.X = dry - trlen
                                                    Dim yPos As Integer = CInt(drx + j * TrackLen)
                                                    OverlapPlateTop(m, i, GraphicsData.DrawData.Row(m).PlateArr(i), j, drx, dly, TrackLen, Common.CommonAtt.Scale)
                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Width = CSng(trlen - ScaledNotsLen)
                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Height = TrackLen
                                                    If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr IsNot Nothing Then
                                                        Try
                                                            l1 = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr.Length - 1
                                                        Catch ex As Exception
                                                            Continue For
                                                        End Try
                                                        For notIdx = 1 To l1
                                                            If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).TrackNumber = j + 1 Then
                                                                NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Ends
                                                                NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Start
                                                                NotsLen = NotsEnd - NotsStart
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Width = NotsLen * Common.CommonAtt.Scale
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Height = TrackLen
                                                                ' Right-aligned track, so the offset is measured
                                                                ' back from dry using Ends.
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.X = dry - NotsEnd * Common.CommonAtt.Scale
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Y = GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Y
                                                            End If
                                                        Next
                                                    End If
                                                Next
                                            ' TR Raster alternates like BR: even j from the right
                                            ' edge, odd j from the left.
                                            Case "Raster"
                                                ' Raster bound from TrackArr; if TrackArr is
                                                ' Nothing, the Length read throws and the
                                                ' plate-level catch skips this plate and its
                                                ' FillHorTrans call.
                                                For j = 0 To GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr.Length - 1
                                                    Dim NotsEnd As Integer
                                                    Dim NotsStart As Integer
                                                    Dim NotsLen As Integer
                                                    If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr Is Nothing Then
                                                        NotsEnd = 0
                                                        NotsStart = 0
                                                        NotsLen = 0
                                                    Else
                                                        Try
                                                            NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Ends
                                                            NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Start
                                                            NotsLen = NotsEnd - NotsStart
                                                        Catch ex As Exception
                                                            NotsEnd = 0
                                                            NotsStart = 0
                                                            NotsLen = 0
                                                        End Try
                                                    End If
                                                    Dim ScaledNotsLen As Integer = CInt(NotsLen * Common.CommonAtt.Scale)
                                                    Dim trlen As Integer = CInt(TankData.Tank.Row(m).Plates(i).Track(j).Length * Common.CommonAtt.Scale)
                                                    ' All four corner values are refreshed before the
                                                    ' parity test, so both branches measure from
                                                    ' PlateRect as it stands for this track.
                                                    dlx = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Left)
                                                    dly = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Bottom)
                                                    dry = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Right)
                                                    drx = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Top)
                                                    Dim n1 As Double = System.Math.IEEERemainder(j, 2)
                                                    If Not (n1 = 0) Then
                                                        ' Odd tracks start at the left edge plus the cut,
                                                        ' while TR Fixed keeps every track at the right
                                                        ' edge. Example: dlx 60 and cut 9 give X 69.
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.X = dlx + ScaledNotsLen
                                                        Dim yPos As Integer = CInt(drx + j * TrackLen)
                                                        OverlapPlateTop(m, i, GraphicsData.DrawData.Row(m).PlateArr(i), j, drx, dly, TrackLen, Common.CommonAtt.Scale)
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Width = CSng(trlen - ScaledNotsLen)
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Height = TrackLen
                                                        If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr IsNot Nothing Then
                                                            Try
                                                                l1 = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr.Length - 1
                                                            Catch ex As Exception
                                                                Continue For
                                                            End Try
                                                            For notIdx = 1 To l1
                                                                If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).TrackNumber = j + 1 Then
                                                                    NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Ends
                                                                    NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Start
                                                                    NotsLen = NotsEnd - NotsStart
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Width = NotsLen * Common.CommonAtt.Scale
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Height = TrackLen
                                                                    ' Odd tracks are left-aligned, so Start is measured
                                                                    ' from dlx.
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.X = dlx + NotsStart * Common.CommonAtt.Scale
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Y = GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Y
                                                                End If
                                                            Next
                                                        End If
                                                    Else
                                                        ' Even tracks end at the right edge. Example: dry
                                                        ' 500 and trlen 120 give X 380; the cut shortens the
                                                        ' Width so the track stops before dry.
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.X = dry - trlen
                                                        Dim yPos As Integer = CInt(drx + j * TrackLen)
                                                        OverlapPlateTop(m, i, GraphicsData.DrawData.Row(m).PlateArr(i), j, drx, dly, TrackLen, Common.CommonAtt.Scale)
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Width = CSng(trlen - ScaledNotsLen)
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Height = TrackLen
                                                        If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr IsNot Nothing Then
                                                            Try
                                                                l1 = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr.Length - 1
                                                            Catch ex As Exception
                                                                Continue For
                                                            End Try
                                                            For notIdx = 1 To l1
                                                                If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).TrackNumber = j + 1 Then
                                                                    NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Ends
                                                                    NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Start
                                                                    NotsLen = NotsEnd - NotsStart
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Width = NotsLen * Common.CommonAtt.Scale
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Height = TrackLen
                                                                    ' Even tracks are right-aligned, so Ends is measured
                                                                    ' back from dry.
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.X = dry - NotsEnd * Common.CommonAtt.Scale
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Y = GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Y
                                                                End If
                                                            Next
                                                        End If
                                                    End If
                                                Next
                                        End Select
                                End Select
                                ' Runs for every horizontal plate whatever its datum, with the
                                ' corner values as the cases above left them. For BL, BR and TL
                                ' this is the second call for the same plate. For TR, and for any
                                ' datum the cases do not match, it is the only call.
                                Try
                                    FillHorTrans(m, i, dlx, dry, drx, dly, TrackLen, strdtm)
                                Catch ex As Exception
                                End Try
                            ' Vertical plate: tracks are columns. Width is TrackLen, and Height is
                            ' trlen less the cut. This method sets Rect.Y but never Rect.X, so
                            ' Rect.X keeps the default from the first-pass ReDim unless
                            ' OverlapPlateLeft or OverlapPlateRight writes it. L datums call
                            ' OverlapPlateLeft and R datums OverlapPlateRight. B datums align
                            ' Fixed tracks to the bottom edge, T datums to the top.
                            Case "V"
                                ' Datum and scan method are read the same way as for horizontal
                                ' plates, and the same exact-text matching applies to both.
                                Dim strdtm As String = TankData.Tank.Row(m).Plates(i).TankDatum.ToString()
                                strdtm = strdtm.ToUpper()
                                Dim strScanMethod As String = TankData.Tank.Row(m).Plates(i).ScanMethod.ToString()
                                strScanMethod.ToUpper()
                                Select Case strdtm
                                    Case "BL"
                                        Select Case strScanMethod
                                            Case "Fixed"
                                                For j = 0 To k
                                                    Dim NotsEnd As Integer
                                                    Dim NotsStart As Integer
                                                    Dim NotsLen As Integer
                                                    If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr Is Nothing Then
                                                        NotsEnd = 0
                                                        NotsStart = 0
                                                        NotsLen = 0
                                                    Else
                                                        Try
                                                            NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Ends
                                                            NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Start
                                                            NotsLen = NotsEnd - NotsStart
                                                        Catch ex As Exception
                                                            NotsEnd = 0
                                                            NotsStart = 0
                                                            NotsLen = 0
                                                        End Try
                                                    End If
                                                    Dim ScaledNotsLen As Integer = CInt(NotsLen * Common.CommonAtt.Scale)
                                                    Dim trlen As Integer = CInt(TankData.Tank.Row(m).Plates(i).Track(j).Length * Common.CommonAtt.Scale)
                                                    ' Only dlx and dly are refreshed per track. dry,
                                                    ' passed to OverlapPlateLeft, and drx keep the
                                                    ' values read before the orientation Select.
                                                    dlx = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Left)
                                                    dly = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Bottom)
                                                    Dim xPos As Integer = CInt(dlx + j * TrackLen)
                                                    ' Unlike the horizontal helpers, OverlapPlateLeft is
                                                    ' given dlx and dry, the left and right edges. It
                                                    ' runs before this track's Y, Width and Height are
                                                    ' written.
                                                    OverlapPlateLeft(m, i, GraphicsData.DrawData.Row(m).PlateArr(i), j, dlx, dry, TrackLen, Common.CommonAtt.Scale)
                                                    ' Bottom-aligned: dly holds PlateRect.Bottom, and
                                                    ' the cut comes off the height, so the gap lies at
                                                    ' the bottom. Example: dly 800, trlen 300 and cut 20
                                                    ' give Y 500 and Height 280, ending at 780.
                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Y = dly - trlen
                                                    ' Width is the same TrackLen for every column of the
                                                    ' plate, taken from FloormapDataWidth or length as
                                                    ' worked out before the orientation Select.
                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Width = TrackLen
                                                    ' Height is the scaled length minus the cut. With no
                                                    ' NotsArr the cut is 0: trlen 300 gives Height 300
                                                    ' and Y = dly - 300, so the column reaches down
                                                    ' exactly to the bottom edge.
                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Height = CSng(trlen - ScaledNotsLen)
                                                    If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr IsNot Nothing Then
                                                        Try
                                                            l1 = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr.Length - 1
                                                        Catch ex As Exception
                                                            Continue For
                                                        End Try
                                                        For notIdx = 1 To l1
                                                            If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).TrackNumber = j + 1 Then
                                                                NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Ends
                                                                NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Start
                                                                NotsLen = NotsEnd - NotsStart
                                                                ' On a vertical plate the roles swap. Width is
                                                                ' TrackLen, and the scaled span, not rounded,
                                                                ' becomes the Height.
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Width = TrackLen
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Height = NotsLen * Common.CommonAtt.Scale
                                                                ' Copies the X the track has at this point. For
                                                                ' vertical plates Rect.X is written only by the
                                                                ' OverlapPlate call, if at all, so this line must
                                                                ' stay after that call for the same track.
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.X = GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.X
                                                                ' Measured up from the bottom edge using Ends.
                                                                ' Example: dly 800, Start 40, Ends 100 and Scale 0.5
                                                                ' give Y 750 and Height 30, covering 750 to 780.
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Y = dly - NotsEnd * Common.CommonAtt.Scale
                                                            End If
                                                        Next
                                                    End If
                                                Next
                                            ' BL Raster on a vertical plate: even j are aligned to
                                            ' the bottom edge and odd j to the top.
                                            Case "Raster"
                                                ' Bound from TrackArr as in the horizontal Raster
                                                ' cases, so Track needs at least that many entries.
                                                For j = 0 To GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr.Length - 1
                                                    Dim NotsEnd As Integer
                                                    Dim NotsStart As Integer
                                                    Dim NotsLen As Integer
                                                    If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr Is Nothing Then
                                                        NotsEnd = 0
                                                        NotsStart = 0
                                                        NotsLen = 0
                                                    Else
                                                        Try
                                                            NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Ends
                                                            NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Start
                                                            NotsLen = NotsEnd - NotsStart
                                                        Catch ex As Exception
                                                            NotsEnd = 0
                                                            NotsStart = 0
                                                            NotsLen = 0
                                                        End Try
                                                    End If
                                                    Dim ScaledNotsLen As Integer = CInt(NotsLen * Common.CommonAtt.Scale)
                                                    ' trlen is rounded by CInt as in the horizontal
                                                    ' cases. Example: Length 255 at Scale 0.2 gives 51.
                                                    Dim trlen As Integer = CInt(TankData.Tank.Row(m).Plates(i).Track(j).Length * Common.CommonAtt.Scale)
                                                    ' Only dlx and dly are re-read here. drx and dry
                                                    ' keep the values read from the same PlateRect
                                                    ' before the orientation Select.
                                                    dlx = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Left)
                                                    dly = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Bottom)
                                                    Dim n1 As Double = System.Math.IEEERemainder(j, 2)
                                                    ' j = 0 takes the else branch and starts at the
                                                    ' bottom edge; j = 1 starts at the top, so
                                                    ' neighbouring columns run in opposite directions.
                                                    If Not (n1 = 0) Then
                                                        Dim xPos As Integer = CInt(dlx + j * TrackLen)
                                                        ' Both branches call OverlapPlateLeft with the same
                                                        ' arguments; only Y and the edge the not offsets are
                                                        ' measured from depend on parity.
                                                        OverlapPlateLeft(m, i, GraphicsData.DrawData.Row(m).PlateArr(i), j, dlx, dry, TrackLen, Common.CommonAtt.Scale)
                                                        ' Top-aligned: drx holds PlateRect.Top, and the cut
                                                        ' moves the start down. Example: drx 200, trlen 300
                                                        ' and cut 20 give Y 220 and Height 280, ending at
                                                        ' 500 = drx + trlen.
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Y = drx + ScaledNotsLen
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Width = TrackLen
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Height = CSng(trlen - ScaledNotsLen)
                                                        If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr IsNot Nothing Then
                                                            Try
                                                                l1 = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr.Length - 1
                                                            Catch ex As Exception
                                                                Continue For
                                                            End Try
                                                            For notIdx = 1 To l1
                                                                If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).TrackNumber = j + 1 Then
                                                                    NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Ends
                                                                    NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Start
                                                                    NotsLen = NotsEnd - NotsStart
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Width = TrackLen
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Height = NotsLen * Common.CommonAtt.Scale
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.X = GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.X
                                                                    ' Measured down from the top edge using Start,
                                                                    ' matching the top-aligned track.
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Y = drx + NotsStart * Common.CommonAtt.Scale
                                                                End If
                                                            Next
                                                        End If
                                                    Else

                                                        Dim xPos As Integer = CInt(dlx + j * TrackLen)
                                                        OverlapPlateLeft(m, i, GraphicsData.DrawData.Row(m).PlateArr(i), j, dlx, dry, TrackLen, Common.CommonAtt.Scale)
                                                        ' Example: dly 900, trlen 350 and a cut of 14 give Y
                                                        ' 550 and Height 336, so the column ends at 886,
                                                        ' fourteen units above the bottom edge.
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Y = dly - trlen
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Width = TrackLen
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Height = CSng(trlen - ScaledNotsLen)
                                                        If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr IsNot Nothing Then
                                                            Try
                                                                l1 = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr.Length - 1
                                                            Catch ex As Exception
                                                                Continue For
                                                            End Try
                                                            For notIdx = 1 To l1
                                                                If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).TrackNumber = j + 1 Then
                                                                    NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Ends
                                                                    NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Start
                                                                    NotsLen = NotsEnd - NotsStart
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Width = TrackLen
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Height = NotsLen * Common.CommonAtt.Scale
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.X = GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.X
                                                                    ' Bottom-aligned track, so the offset is measured up
                                                                    ' from dly using Ends.
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Y = dly - NotsEnd * Common.CommonAtt.Scale
                                                                End If
                                                            Next
                                                        End If
                                                    End If
                                                Next
                                        End Select
                                        ' Only the four datum cases call VerticalTransDefects.
                                        ' There is no call after the datum Select as there is for
                                        ' horizontal plates, so a vertical plate with any other
                                        ' datum gets no transverse defects here. Exceptions are
                                        ' swallowed, so tracks already placed keep their
                                        ' rectangles.
                                        Try
                                            VerticalTransDefects(m, i, dlx, dry, drx, dly, TrackLen, strdtm)
                                        Catch ex As Exception
                                        End Try
                                    ' BR on a vertical plate: Fixed tracks are aligned to the
                                    ' bottom edge like BL, with OverlapPlateRight.
                                    Case "BR"
                                        Select Case strScanMethod
                                            Case "Fixed"
                                                For j = 0 To k
                                                    Dim NotsEnd As Integer
                                                    Dim NotsStart As Integer
                                                    Dim NotsLen As Integer
                                                    If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr Is Nothing Then
                                                        NotsEnd = 0
                                                        NotsStart = 0
                                                        NotsLen = 0
                                                    Else
                                                        Try
                                                            NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Ends
                                                            NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Start
                                                            NotsLen = NotsEnd - NotsStart
                                                        Catch ex As Exception
                                                            NotsEnd = 0
                                                            NotsStart = 0
                                                            NotsLen = 0
                                                        End Try
                                                    End If
                                                    Dim ScaledNotsLen As Integer = CInt(NotsLen * Common.CommonAtt.Scale)
                                                    Dim trlen As Integer = CInt(TankData.Tank.Row(m).Plates(i).Track(j).Length * Common.CommonAtt.Scale)
                                                    ' Only dlx and dly are refreshed per track.
                                                    ' OverlapPlateRight receives dry as read before the
                                                    ' orientation Select.
                                                    dlx = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Left)
                                                    dly = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Bottom)
                                                    Dim xPos As Integer = CInt(dry - (j + 1) * TrackLen)
                                                    ' OverlapPlateRight takes the same argument list as
                                                    ' OverlapPlateLeft, with dlx and dry as the left and
                                                    ' right edges.
                                                    OverlapPlateRight(m, i, GraphicsData.DrawData.Row(m).PlateArr(i), j, dlx, dry, TrackLen, Common.CommonAtt.Scale)
                                                    ' Bottom-aligned as in BL. Example: dly 700 and
                                                    ' trlen 240 give Y 460, and the cut shortens the
                                                    ' column at its bottom end.
                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Y = dly - trlen
                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Width = TrackLen
                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Height = CSng(trlen - ScaledNotsLen)
                                                    If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr IsNot Nothing Then
                                                        Try
                                                            l1 = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr.Length - 1
                                                        Catch ex As Exception
                                                            Continue For
                                                        End Try
                                                        For notIdx = 1 To l1
                                                            If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).TrackNumber = j + 1 Then
                                                                NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Ends
                                                                NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Start
                                                                NotsLen = NotsEnd - NotsStart
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Width = TrackLen
                                                                ' Height uses the unrounded span. Example: Start 10
                                                                ' and Ends 35 at Scale 0.5 give Height 12.5, with Y
                                                                ' at dly - 17.5, so the not ends 5 units above the
                                                                ' bottom edge.
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Height = NotsLen * Common.CommonAtt.Scale
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.X = GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.X
                                                                ' Measured up from the bottom edge using Ends.
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Y = dly - NotsEnd * Common.CommonAtt.Scale
                                                            End If
                                                        Next
                                                    End If

                                                Next
                                            ' BR Raster: even j from the bottom edge and odd j
                                            ' from the top, as for BL.
                                            Case "Raster"
                                                For j = 0 To GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr.Length - 1
                                                    Dim NotsEnd As Integer
                                                    Dim NotsStart As Integer
                                                    Dim NotsLen As Integer
                                                    If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr Is Nothing Then
                                                        NotsEnd = 0
                                                        NotsStart = 0
                                                        NotsLen = 0
                                                    Else
                                                        Try
                                                            NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Ends
                                                            NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Start
                                                            NotsLen = NotsEnd - NotsStart
                                                        Catch ex As Exception
                                                            NotsEnd = 0
                                                            NotsStart = 0
                                                            NotsLen = 0
                                                        End Try
                                                    End If
                                                    Dim ScaledNotsLen As Integer = CInt(NotsLen * Common.CommonAtt.Scale)
                                                    Dim trlen As Integer = CInt(TankData.Tank.Row(m).Plates(i).Track(j).Length * Common.CommonAtt.Scale)
                                                    ' Only dlx and dly are refreshed per track. The odd
                                                    ' branch's Y uses drx as read before the orientation
                                                    ' Select.
                                                    dlx = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Left)
                                                    dly = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Bottom)
                                                    ' Odd tracks hang from drx and even tracks from dly;
                                                    ' j = 0 therefore starts at the bottom edge of the
                                                    ' plate.
                                                    Dim n1 As Double = System.Math.IEEERemainder(j, 2)
                                                    If Not (n1 = 0) Then
                                                        Dim xPos As Integer = CInt(dry - (j + 1) * TrackLen)
                                                        OverlapPlateRight(m, i, GraphicsData.DrawData.Row(m).PlateArr(i), j, dlx, dry, TrackLen, Common.CommonAtt.Scale)
                                                        ' Example: drx 150 and a cut of 8 give Y 158. With
                                                        ' trlen 260 the Height is 252, so the column ends at
                                                        ' 410, which is drx + trlen.
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Y = drx + ScaledNotsLen
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Width = TrackLen
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Height = CSng(trlen - ScaledNotsLen)
                                                        If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr IsNot Nothing Then
                                                            Try
                                                                l1 = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr.Length - 1
                                                            Catch ex As Exception
                                                                Continue For
                                                            End Try
                                                            For notIdx = 1 To l1
                                                                If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).TrackNumber = j + 1 Then
                                                                    NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Ends
                                                                    NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Start
                                                                    NotsLen = NotsEnd - NotsStart
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Width = TrackLen
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Height = NotsLen * Common.CommonAtt.Scale
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.X = GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.X
                                                                    ' Odd tracks are top-aligned, so Start is measured
                                                                    ' down from drx.
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Y = drx + NotsStart * Common.CommonAtt.Scale
                                                                End If
                                                            Next
                                                        End If
                                                    Else
                                                        Dim xPos As Integer = CInt(dry - (j + 1) * TrackLen)
                                                        OverlapPlateRight(m, i, GraphicsData.DrawData.Row(m).PlateArr(i), j, dlx, dry, TrackLen, Common.CommonAtt.Scale)
                                                        ' Even tracks hang from dly, the same rule as BR
                                                        ' Fixed, with the cut taken off the bottom end.
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Y = dly - trlen
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Width = TrackLen
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Height = CSng(trlen - ScaledNotsLen)
                                                        If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr IsNot Nothing Then
                                                            Try
                                                                l1 = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr.Length - 1
                                                            Catch ex As Exception
                                                                Continue For
                                                            End Try
                                                            For notIdx = 1 To l1
                                                                If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).TrackNumber = j + 1 Then
                                                                    NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Ends
                                                                    NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Start
                                                                    NotsLen = NotsEnd - NotsStart
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Width = TrackLen
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Height = NotsLen * Common.CommonAtt.Scale
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.X = GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.X
                                                                    ' Even tracks are bottom-aligned, so Ends is
                                                                    ' measured up from dly.
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Y = dly - NotsEnd * Common.CommonAtt.Scale
                                                                End If
                                                            Next
                                                        End If
                                                    End If
                                                Next
                                        End Select
                                        Try
                                            VerticalTransDefects(m, i, dlx, dry, drx, dly, TrackLen, strdtm)
                                        Catch ex As Exception
                                        End Try
                                    ' TL on a vertical plate: Fixed tracks are aligned to the top
                                    ' edge, with OverlapPlateLeft.
                                    Case "TL"
                                        Select Case strScanMethod
                                            Case "Fixed"
                                                For j = 0 To k
                                                    Dim NotsEnd As Integer
                                                    Dim NotsStart As Integer
                                                    Dim NotsLen As Integer
                                                    If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr Is Nothing Then
                                                        NotsEnd = 0
                                                        NotsStart = 0
                                                        NotsLen = 0
                                                    Else
                                                        Try
                                                            NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Ends
                                                            NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Start
                                                            NotsLen = NotsEnd - NotsStart
                                                        Catch ex As Exception
                                                            NotsEnd = 0
                                                            NotsStart = 0
                                                            NotsLen = 0
                                                        End Try
                                                    End If
                                                    Dim ScaledNotsLen As Integer = CInt(NotsLen * Common.CommonAtt.Scale)
                                                    Dim trlen As Integer = CInt(TankData.Tank.Row(m).Plates(i).Track(j).Length * Common.CommonAtt.Scale)
                                                    ' dlx and dly are refreshed per track. drx, used for
                                                    ' Y below, keeps the value read before the
                                                    ' orientation Select.
                                                    dlx = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Left)
                                                    dly = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Bottom)
                                                    Dim xPos As Integer = CInt(dlx + j * TrackLen)
                                                    OverlapPlateLeft(m, i, GraphicsData.DrawData.Row(m).PlateArr(i), j, dlx, dry, TrackLen, Common.CommonAtt.Scale)
                                                    ' Top-aligned: the cut moves the start down from
                                                    ' drx, and the bottom stays at drx + trlen.
                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Y = drx + ScaledNotsLen
                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Width = TrackLen
                                                    ' Example: drx 100, trlen 200 and a cut of 0 give Y
                                                    ' 100 and Height 200, so the column fills from the
                                                    ' top edge down to 300.
                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Height = CSng(trlen - ScaledNotsLen)
                                                    If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr IsNot Nothing Then
                                                        Try
                                                            l1 = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr.Length - 1
                                                        Catch ex As Exception
                                                            Continue For
                                                        End Try
                                                        For notIdx = 1 To l1
                                                            If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).TrackNumber = j + 1 Then
                                                                NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Ends
                                                                NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Start
                                                                NotsLen = NotsEnd - NotsStart
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Width = TrackLen
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Height = NotsLen * Common.CommonAtt.Scale
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.X = GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.X
                                                                ' Measured down from the top edge using Start.
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Y = drx + NotsStart * Common.CommonAtt.Scale
                                                            End If
                                                        Next
                                                    End If
                                                Next
                                            ' TL Raster reverses BL: even j from the top edge and
                                            ' odd j from the bottom.
                                            Case "Raster"
                                                ' Bound from TrackArr. dlx and dly are refreshed per
                                                ' track below, while drx and dry are not.
                                                For j = 0 To GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr.Length - 1
                                                    Dim NotsEnd As Integer
                                                    Dim NotsStart As Integer
                                                    Dim NotsLen As Integer
                                                    If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr Is Nothing Then
                                                        NotsEnd = 0
                                                        NotsStart = 0
                                                        NotsLen = 0
                                                    Else
                                                        Try
                                                            NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Ends
                                                            NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Start
                                                            NotsLen = NotsEnd - NotsStart
                                                        Catch ex As Exception
                                                            NotsEnd = 0
                                                            NotsStart = 0
                                                            NotsLen = 0
                                                        End Try
                                                    End If
                                                    Dim ScaledNotsLen As Integer = CInt(NotsLen * Common.CommonAtt.Scale)
                                                    Dim trlen As Integer = CInt(TankData.Tank.Row(m).Plates(i).Track(j).Length * Common.CommonAtt.Scale)
                                                    dlx = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Left)
                                                    dly = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Bottom)
                                                    Dim n1 As Double = System.Math.IEEERemainder(j, 2)
                                                    If Not (n1 = 0) Then
                                                        Dim xPos As Integer = CInt(dlx + j * TrackLen)
                                                        OverlapPlateLeft(m, i, GraphicsData.DrawData.Row(m).PlateArr(i), j, dlx, dry, TrackLen, Common.CommonAtt.Scale)
                                                        ' Example: dly 820 and trlen 300 give Y 520 for an
                                                        ' odd track. The cut shortens the Height, so the
                                                        ' column stops short of the bottom edge.
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Y = dly - trlen
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Width = TrackLen
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Height = CSng(trlen - ScaledNotsLen)
                                                        If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr IsNot Nothing Then
                                                            Try
                                                                l1 = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr.Length - 1
                                                            Catch ex As Exception
                                                                Continue For
                                                            End Try
                                                            For notIdx = 1 To l1
                                                                If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).TrackNumber = j + 1 Then
                                                                    NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Ends
                                                                    NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Start
                                                                    NotsLen = NotsEnd - NotsStart
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Width = TrackLen
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Height = NotsLen * Common.CommonAtt.Scale
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.X = GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.X
                                                                    ' Odd tracks are bottom-aligned, so Ends is measured
                                                                    ' up from dly.
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Y = dly - NotsEnd * Common.CommonAtt.Scale
                                                                End If
                                                            Next
                                                        End If
                                                    Else
                                                        Dim xPos As Integer = CInt(dlx + j * TrackLen)
                                                        OverlapPlateLeft(m, i, GraphicsData.DrawData.Row(m).PlateArr(i), j, dlx, dry, TrackLen, Common.CommonAtt.Scale)
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Y = drx + ScaledNotsLen
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Width = TrackLen
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Height = CSng(trlen - ScaledNotsLen)
                                                        If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr IsNot Nothing Then
                                                            Try
                                                                l1 = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr.Length - 1
                                                            Catch ex As Exception
                                                                Continue For
                                                            End Try
                                                            For notIdx = 1 To l1
                                                                If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).TrackNumber = j + 1 Then
                                                                    NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Ends
                                                                    NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Start
                                                                    NotsLen = NotsEnd - NotsStart
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Width = TrackLen
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Height = NotsLen * Common.CommonAtt.Scale
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.X = GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.X
                                                                    ' Even tracks are top-aligned, so Start is measured
                                                                    ' down from drx.
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Y = drx + NotsStart * Common.CommonAtt.Scale
                                                                End If
                                                            Next
                                                        End If
                                                    End If
                                                Next
                                        End Select
                                        Try
                                            VerticalTransDefects(m, i, dlx, dry, drx, dly, TrackLen, strdtm)
                                        Catch ex As Exception
                                        End Try
                                    ' TR on a vertical plate: Fixed tracks are aligned to the top
                                    ' edge, with OverlapPlateRight.
                                    Case "TR"
                                        Select Case strScanMethod
                                            Case "Fixed"
                                                For j = 0 To k
                                                    Dim NotsEnd As Integer
                                                    Dim NotsStart As Integer
                                                    Dim NotsLen As Integer
                                                    If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr Is Nothing Then
                                                        NotsEnd = 0
                                                        NotsStart = 0
                                                        NotsLen = 0
                                                    Else
                                                        Try
                                                            NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Ends
                                                            NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Start
                                                            NotsLen = NotsEnd - NotsStart
                                                        Catch ex As Exception
                                                            NotsEnd = 0
                                                            NotsStart = 0
                                                            NotsLen = 0
                                                        End Try
                                                    End If
                                                    Dim ScaledNotsLen As Integer = CInt(NotsLen * Common.CommonAtt.Scale)
                                                    Dim trlen As Integer = CInt(TankData.Tank.Row(m).Plates(i).Track(j).Length * Common.CommonAtt.Scale)
                                                    ' dlx and dly are refreshed per track. drx and dry
                                                    ' keep the values read before the orientation
                                                    ' Select.
                                                    dlx = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Left)
                                                    dly = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Bottom)
                                                    Dim xPos As Integer = CInt(dry - (j + 1) * TrackLen)
                                                    ' OverlapPlateRight is called with dlx and dry, as
                                                    ' in the BR cases; only the Y rule differs for the T
                                                    ' datum.
                                                    OverlapPlateRight(m, i, GraphicsData.DrawData.Row(m).PlateArr(i), j, dlx, dry, TrackLen, Common.CommonAtt.Scale)
                                                    ' Top-aligned like TL Fixed. Example: drx 40, trlen
                                                    ' 500 and a cut of 50 give Y 90 and Height 450,
                                                    ' ending at 540.
                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Y = drx + ScaledNotsLen
                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Width = TrackLen
                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Height = CSng(trlen - ScaledNotsLen)
                                                    If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr IsNot Nothing Then
                                                        Try
                                                            l1 = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr.Length - 1
                                                        Catch ex As Exception
                                                            Continue For
                                                        End Try
                                                        For notIdx = 1 To l1
                                                            If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).TrackNumber = j + 1 Then
                                                                NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Ends
                                                                NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Start
                                                                NotsLen = NotsEnd - NotsStart
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Width = TrackLen
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Height = NotsLen * Common.CommonAtt.Scale
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.X = GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.X
                                                                ' Measured down from the top edge using Start,
                                                                ' matching the top-aligned track.
                                                                GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Y = drx + NotsStart * Common.CommonAtt.Scale
                                                            End If
                                                        Next
                                                    End If
                                                Next
                                            ' TR Raster: even j from the top edge and odd j from
                                            ' the bottom, as for TL.
                                            Case "Raster"
                                                For j = 0 To GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr.Length - 1
                                                    Dim NotsEnd As Integer
                                                    Dim NotsStart As Integer
                                                    Dim NotsLen As Integer
                                                    If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr Is Nothing Then
                                                        NotsEnd = 0
                                                        NotsStart = 0
                                                        NotsLen = 0
                                                    Else
                                                        Try
                                                            NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Ends
                                                            NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(0).Start
                                                            NotsLen = NotsEnd - NotsStart
                                                        Catch ex As Exception
                                                            NotsEnd = 0
                                                            NotsStart = 0
                                                            NotsLen = 0
                                                        End Try
                                                    End If
                                                    Dim ScaledNotsLen As Integer = CInt(NotsLen * Common.CommonAtt.Scale)
                                                    Dim trlen As Integer = CInt(TankData.Tank.Row(m).Plates(i).Track(j).Length * Common.CommonAtt.Scale)
                                                    dlx = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Left)
                                                    dly = CInt(GraphicsData.DrawData.Row(m).PlateArr(i).PlateRect.Bottom)
                                                    ' Same parity test as the other Raster loops: a
                                                    ' non-zero result means odd j.
                                                    Dim n1 As Double = System.Math.IEEERemainder(j, 2)
                                                    If Not (n1 = 0) Then
                                                        Dim xPos As Integer = CInt(dry - (j + 1) * TrackLen)
                                                        OverlapPlateRight(m, i, GraphicsData.DrawData.Row(m).PlateArr(i), j, dlx, dry, TrackLen, Common.CommonAtt.Scale)
                                                        ' Example: dly 640, trlen 200 and a cut of 12 give Y
                                                        ' 440 and Height 188, so the column ends at 628.
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Y = dly - trlen
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Width = TrackLen
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Height = CSng(trlen - ScaledNotsLen)
                                                        If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr IsNot Nothing Then
                                                            Try
                                                                l1 = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr.Length - 1
                                                            Catch ex As Exception
                                                                Continue For
                                                            End Try
                                                            For notIdx = 1 To l1
                                                                If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).TrackNumber = j + 1 Then
                                                                    NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Ends
                                                                    NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Start
                                                                    NotsLen = NotsEnd - NotsStart
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Width = TrackLen
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Height = NotsLen * Common.CommonAtt.Scale
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.X = GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.X
                                                                    ' Odd tracks are bottom-aligned, so Ends is measured
                                                                    ' up from dly.
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Y = dly - NotsEnd * Common.CommonAtt.Scale
                                                                End If
                                                            Next
                                                        End If
                                                    Else
                                                        Dim xPos As Integer = CInt(dry - (j + 1) * TrackLen)
                                                        OverlapPlateRight(m, i, GraphicsData.DrawData.Row(m).PlateArr(i), j, dlx, dry, TrackLen, Common.CommonAtt.Scale)
                                                        ' Example: drx 80 and a cut of 6 give Y 86. With
                                                        ' trlen 150 the Height is 144, ending at 230, which
                                                        ' is drx + trlen.
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Y = drx + ScaledNotsLen
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Width = TrackLen
                                                        GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.Height = CSng(trlen - ScaledNotsLen)
                                                        If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr IsNot Nothing Then
                                                            Try
                                                                l1 = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr.Length - 1
                                                            Catch ex As Exception
                                                                Continue For
                                                            End Try
                                                            For notIdx = 1 To l1
                                                                If TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).TrackNumber = j + 1 Then
                                                                    NotsEnd = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Ends
                                                                    NotsStart = TankData.Tank.Row(m).Plates(i).Track(j).NotsArr(notIdx).Start
                                                                    NotsLen = NotsEnd - NotsStart
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Width = TrackLen
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Height = NotsLen * Common.CommonAtt.Scale
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.X = GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).Rect.X
                                                                    ' Even tracks are top-aligned, so Start is measured
                                                                    ' down from drx.
                                                                    GraphicsData.DrawData.Row(m).PlateArr(i).TrackArr(j).NotArr(notIdx).NotRect.Y = drx + NotsStart * Common.CommonAtt.Scale
                                                                End If
                                                            Next
                                                        End If
                                                    End If
                                                Next
                                        End Select
                                        Try
                                            VerticalTransDefects(m, i, dlx, dry, drx, dly, TrackLen, strdtm)
                                        Catch ex As Exception
                                        End Try
                                End Select
                        End Select
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
            End Try
        Next
    End Sub
End Class
