' Lays out the single-plate edit view for transverse tracks. It reads each track's geometry, its
' Nots spans and its defect records from TankData.Tank, where rows and plates are addressed
' 1-based, and writes scaled rectangles into SinglePlateStruct.EditPlate.Trans.
' FillEditTransEditDefects rebuilds the whole Trans array, placing each track from the plate's
' reference corner and scan direction, then fills the Nots rectangles and hands the track index to
' TransEditDefects with a pair of flags. VertEditTransEditDefects fills the Defects of one track
' by offsetting from that track's stored rectangle, so the track rectangle has to be computed
' before it runs. Both methods derive a channel-based width offset from the same plate and
' CommonAtt values.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Math

Partial Public Class DrawPlate
    Inherits FillGraphicData

    ''' <summary>
    ''' Row and Plate are 1-based. PlateLeft to PlateBottom are the plate's on-screen edges, and
    ''' ScaledTrackwidth is the drawn width of every track and Nots rectangle. PlateReference picks
    ''' the edge that DistanceX is measured from: BL and TL measure from the left edge, BR and TR
    ''' from the right edge. Within each corner, the scan direction decides whether the track hangs
    ''' from the top edge or rises from the bottom edge.
    ''' </summary>
    Private Sub FillEditTransEditDefects(Row As Integer, Plate As Integer, PlateLeft As Integer, PlateRight As Integer, PlateTop As Integer, PlateBottom As Integer, ScaledTrackwidth As Double, PlateReference As String)

        ' A plate with no Transverse array leaves EditPlate.Trans exactly as it was, including any
        ' rectangles laid out for a previous plate.
        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse IsNot Nothing Then

            Dim TransArrLen As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse.Length
            ' ReDim without Preserve discards the previous rectangles and sizes Trans one-to-one
            ' with the source tracks; an empty Transverse array yields an empty Trans. Entries the
            ' loops below never reach stay at their default values, for example after an early
            ' Exit For or with an unmatched PlateReference.
            ReDim SinglePlateStruct.EditPlate.Trans(TransArrLen - 1)

            Dim TransverseTrackCtr As Integer

            ' Screen width of the block of channels one track consumes: scale times the
            ' per-channel defect width times the channel count. Example: Scale 0.5,
            ' DefectWidthinMM 10 and 2 channels give 10 screen units.
            Dim chanWidth As Double = (SinglePlateStruct.EditPlate.Scale * CommonAtt.DefectWidthinMM) * CommonAtt.NumberOfChannelsToConsume
            Dim widthOffset As Double = 0

            ' The width offset is applied only when the plate has a positive
            ' FloormapDataWidthOffset and the machine is not VS2. In every other case widthOffset
            ' stays 0 and tracks sit exactly at DistanceX. Because widthOffset is zero or
            ' negative, left-referenced tracks subtract it and right-referenced tracks add it.
            ' Either way the track moves away from the reference edge.
            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).FloormapDataWidthOffset > 0 And CommonAtt.MachineUsed <> MachineType.VS2 Then
                ' Converts the millimetre offset into a count of channels, which the next line
                ' turns into screen units. Example: an offset of 30 with DefectWidthinMM_3D of 10
                ' gives 3; with chanWidth 10, widthOffset becomes -30, pushing a left-referenced
                ' track 30 units to the right.
                Dim offsetOfTracks As Double = TankData.Tank.Row(Row - 1).Plates(Plate - 1).FloormapDataWidthOffset / CommonAtt.DefectWidthinMM_3D
                widthOffset -= offsetOfTracks * chanWidth
            End If

            ' The reference is matched case-insensitively. Any value other than the four corner
            ' codes leaves every Trans entry at its default.
            Select Case PlateReference.ToUpper

                ' Bottom-left reference: X grows rightward from PlateLeft. A SAME track is
                ' anchored at the bottom edge, and any other non-empty direction at the top edge.
                Case "BL"
                    For TransverseTrackCtr = 0 To TransArrLen - 1
                        Dim trackScanDirection As String = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).ScanDirection
                        ' VB's = treats Nothing and an empty string alike. So the first track
                        ' without a scan direction ends the loop, and no later track of this plate
                        ' is laid out, even one that has a direction.
                        If trackScanDirection = Nothing Then
                            Exit For
                        ElseIf trackScanDirection.ToUpper = "SAME" Then
                            ' The track's left edge sits DistanceX, scaled, from PlateLeft and is
                            ' then shifted by widthOffset.
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.X = PlateLeft + (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).DistanceX * SinglePlateStruct.EditPlate.Scale) - widthOffset
                            ' Bottom-anchored: the top edge is the far end of the track, Length
                            ' scaled up from PlateBottom. With the height below, the rectangle
                            ' covers DistanceY to Length measured upward. Example: PlateBottom
                            ' 600, Scale 0.5, Length 1000 and DistanceY 200 give Y 100 and height
                            ' 400, so the bottom edge lands at 500, which is DistanceY scaled
                            ' above the plate edge.
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.Y = PlateBottom - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).Length * SinglePlateStruct.EditPlate.Scale)
                            ' Height is the scanned span, Length minus DistanceY. The formula is
                            ' the same in every branch; only Y changes with the anchor.
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).Length * SinglePlateStruct.EditPlate.Scale) - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).DistanceY * SinglePlateStruct.EditPlate.Scale)
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.Width = ScaledTrackwidth

                            Dim nCtr As Integer
                            ' nLen is the last index, so an empty NotsArr gives -1. ReDim then
                            ' creates an empty Nots array, and the loop body never runs.
                            Dim nLen As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr.Length - 1

                            ' Sized to the source Nots array, which discards any slices left from
                            ' an earlier layout of this index.
                            ReDim SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nLen)
                            For nCtr = 0 To nLen
                                ' Each Nots rectangle shares the track's X and width, so it
                                ' overlays a slice of the track column.
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.X = SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.X
                                ' Bottom-anchored like the track: the slice's top is Ends measured
                                ' up from PlateBottom, and its height covers Start to Ends.
                                ' Example: PlateBottom 600, Scale 0.5, Start 300 and Ends 500 give
                                ' Y 350 and height 100, the slice from 350 to 450.
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.Y = PlateBottom - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr(nCtr).Ends * SinglePlateStruct.EditPlate.Scale)
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.Width = ScaledTrackwidth
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr(nCtr).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr(nCtr).Start) * SinglePlateStruct.EditPlate.Scale
                            Next

                            ' The track rectangle and its Nots are complete before this call. In
                            ' all four corners, the flags are (True, True) exactly in the branches
                            ' where the track is anchored at the bottom edge, and (False, False)
                            ' where it is anchored at the top edge.
                            TransEditDefects(True, True, Row, Plate, TransverseTrackCtr)

                        Else
                            ' A non-SAME track at a left reference uses the same X as a SAME one;
                            ' only the vertical anchor differs.
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.X = PlateLeft + (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).DistanceX * SinglePlateStruct.EditPlate.Scale) - widthOffset
                            ' Top-anchored: Y starts DistanceY, scaled, below PlateTop, and with
                            ' the shared height the rectangle ends at PlateTop plus Length scaled.
                            ' Example: PlateTop 50, Scale 0.5, DistanceY 200 and Length 1000 give
                            ' Y 150 and height 400, ending at 550.
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.Y = PlateTop + (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).DistanceY * SinglePlateStruct.EditPlate.Scale)
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).Length * SinglePlateStruct.EditPlate.Scale) - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).DistanceY * SinglePlateStruct.EditPlate.Scale)
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.Width = ScaledTrackwidth

                            Dim nCtr As Integer
                            Dim nLen As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr.Length - 1

                            ReDim SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nLen)
                            For nCtr = 0 To nLen
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.X = SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.X
                                ' Top-anchored Nots slice: it starts at Start, scaled, below
                                ' PlateTop and runs down for Ends minus Start.
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.Y = PlateTop + (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr(nCtr).Start * SinglePlateStruct.EditPlate.Scale)
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.Width = ScaledTrackwidth
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr(nCtr).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr(nCtr).Start) * SinglePlateStruct.EditPlate.Scale
                            Next

                            ' The track is top-anchored, so both flags are False.
                            TransEditDefects(False, False, Row, Plate, TransverseTrackCtr)
                        End If
                    Next
                ' Bottom-right reference: X is measured leftward from PlateRight. As for BL, SAME
                ' means bottom-anchored and any other direction means top-anchored.
                Case "BR"
                    For TransverseTrackCtr = 0 To TransArrLen - 1
                        Dim trackScanDirection As String = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).ScanDirection
                        If trackScanDirection = Nothing Then
                            Exit For
                        ElseIf trackScanDirection.ToUpper = "SAME" Then
                            ' Subtracting ScaledTrackwidth puts the track's right edge, not its
                            ' left, at DistanceX from PlateRight. Example: PlateRight 800,
                            ' DistanceX 100, Scale 0.5 and width 20 give X 730, so the right edge
                            ' is at 750. widthOffset is added here, so a negative offset moves the
                            ' track further left.
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.X = PlateRight - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).DistanceX * SinglePlateStruct.EditPlate.Scale) - ScaledTrackwidth + widthOffset
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.Y = PlateBottom - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).Length * SinglePlateStruct.EditPlate.Scale)
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).Length * SinglePlateStruct.EditPlate.Scale) - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).DistanceY * SinglePlateStruct.EditPlate.Scale)
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.Width = ScaledTrackwidth

                            Dim nCtr As Integer
                            Dim nLen As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr.Length - 1

                            ReDim SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nLen)
                            For nCtr = 0 To nLen
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.X = SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.X
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.Y = PlateBottom - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr(nCtr).Ends * SinglePlateStruct.EditPlate.Scale)
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.Width = ScaledTrackwidth
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr(nCtr).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr(nCtr).Start) * SinglePlateStruct.EditPlate.Scale
                            Next

                            ' The track is bottom-anchored, so the flags are (True, True), as in
                            ' the BL SAME branch.
                            TransEditDefects(True, True, Row, Plate, TransverseTrackCtr)

                        Else
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.X = PlateRight - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).DistanceX * SinglePlateStruct.EditPlate.Scale) - ScaledTrackwidth + widthOffset
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.Y = PlateTop + (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).DistanceY * SinglePlateStruct.EditPlate.Scale)
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).Length * SinglePlateStruct.EditPlate.Scale) - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).DistanceY * SinglePlateStruct.EditPlate.Scale)
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.Width = ScaledTrackwidth

                            Dim nCtr As Integer
                            Dim nLen As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr.Length - 1

                            ReDim SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nLen)
                            For nCtr = 0 To nLen
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.X = SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.X
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.Y = PlateTop + (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr(nCtr).Start * SinglePlateStruct.EditPlate.Scale)
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.Width = ScaledTrackwidth
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr(nCtr).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr(nCtr).Start) * SinglePlateStruct.EditPlate.Scale
                            Next

                            TransEditDefects(False, False, Row, Plate, TransverseTrackCtr)
                        End If
                    Next
                ' Top-right reference: X is computed as for BR, but the anchors swap. SAME tracks
                ' hang from the top edge, and other directions rise from the bottom edge.
                Case "TR"
                    For TransverseTrackCtr = 0 To TransArrLen - 1
                        Dim trackScanDirection As String = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).ScanDirection
                        If trackScanDirection = Nothing Then
                            Exit For
                        ElseIf trackScanDirection.ToUpper = "SAME" Then
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.X = PlateRight - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).DistanceX * SinglePlateStruct.EditPlate.Scale) - ScaledTrackwidth + widthOffset
                            ' A SAME track at a top reference is top-anchored, using the same Y
                            ' and height formulas as the non-SAME branches of BL and BR.
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.Y = PlateTop + (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).DistanceY * SinglePlateStruct.EditPlate.Scale)
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).Length * SinglePlateStruct.EditPlate.Scale) - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).DistanceY * SinglePlateStruct.EditPlate.Scale)
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.Width = ScaledTrackwidth

                            Dim nCtr As Integer
                            Dim nLen As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr.Length - 1

                            ReDim SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nLen)
                            For nCtr = 0 To nLen
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.X = SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.X
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.Y = PlateTop + (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr(nCtr).Start * SinglePlateStruct.EditPlate.Scale)
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.Width = ScaledTrackwidth
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr(nCtr).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr(nCtr).Start) * SinglePlateStruct.EditPlate.Scale
                            Next

                            ' The track is top-anchored, so the flags are (False, False) even
                            ' though the direction is SAME.
                            TransEditDefects(False, False, Row, Plate, TransverseTrackCtr)

                        Else
                            ' The opposite direction at a top reference is anchored at the bottom
                            ' edge.
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.X = PlateRight - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).DistanceX * SinglePlateStruct.EditPlate.Scale) - ScaledTrackwidth + widthOffset
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.Y = PlateBottom - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).Length * SinglePlateStruct.EditPlate.Scale)
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).Length * SinglePlateStruct.EditPlate.Scale) - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).DistanceY * SinglePlateStruct.EditPlate.Scale)
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.Width = ScaledTrackwidth

                            Dim nCtr As Integer
                            Dim nLen As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr.Length - 1

                            ReDim SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nLen)
                            For nCtr = 0 To nLen
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.X = SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.X
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.Y = PlateBottom - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr(nCtr).Ends * SinglePlateStruct.EditPlate.Scale)
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.Width = ScaledTrackwidth
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr(nCtr).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr(nCtr).Start) * SinglePlateStruct.EditPlate.Scale
                            Next

                            ' The track is bottom-anchored, hence (True, True).
                            TransEditDefects(True, True, Row, Plate, TransverseTrackCtr)
                        End If
                    Next
                ' Top-left reference: X runs from PlateLeft as for BL, and the anchors follow TR,
                ' with SAME tracks from the top and others from the bottom.
                Case "TL"
                    For TransverseTrackCtr = 0 To TransArrLen - 1
                        Dim trackScanDirection As String = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).ScanDirection
                        If trackScanDirection = Nothing Then
                            Exit For
                        ElseIf trackScanDirection.ToUpper = "SAME" Then
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.X = PlateLeft + (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).DistanceX * SinglePlateStruct.EditPlate.Scale) - widthOffset
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.Y = PlateTop + (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).DistanceY * SinglePlateStruct.EditPlate.Scale)
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).Length * SinglePlateStruct.EditPlate.Scale) - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).DistanceY * SinglePlateStruct.EditPlate.Scale)
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.Width = ScaledTrackwidth

                            Dim nCtr As Integer
                            Dim nLen As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr.Length - 1

                            ReDim SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nLen)
                            For nCtr = 0 To nLen
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.X = SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.X
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.Y = PlateTop + (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr(nCtr).Start * SinglePlateStruct.EditPlate.Scale)
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.Width = ScaledTrackwidth
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr(nCtr).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr(nCtr).Start) * SinglePlateStruct.EditPlate.Scale
                            Next

                            ' A top-anchored SAME track, so (False, False).
                            TransEditDefects(False, False, Row, Plate, TransverseTrackCtr)

                        Else
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.X = PlateLeft + (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).DistanceX * SinglePlateStruct.EditPlate.Scale) - widthOffset
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.Y = PlateBottom - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).Length * SinglePlateStruct.EditPlate.Scale)
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).Length * SinglePlateStruct.EditPlate.Scale) - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).DistanceY * SinglePlateStruct.EditPlate.Scale)
                            SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.Width = ScaledTrackwidth

                            Dim nCtr As Integer
                            Dim nLen As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr.Length - 1

                            ReDim SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nLen)
                            For nCtr = 0 To nLen
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.X = SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Rect.X
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.Y = PlateBottom - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr(nCtr).Ends * SinglePlateStruct.EditPlate.Scale)
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.Width = ScaledTrackwidth
                                SinglePlateStruct.EditPlate.Trans(TransverseTrackCtr).Nots(nCtr).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr(nCtr).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(TransverseTrackCtr).NotsArr(nCtr).Start) * SinglePlateStruct.EditPlate.Scale
                            Next

                            ' The track is bottom-anchored, so (True, True).
                            TransEditDefects(True, True, Row, Plate, TransverseTrackCtr)
                        End If
                    Next
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Fills the Defects array of one transverse track; Trans is its 0-based index, while Row and
    ''' Plate stay 1-based. It reads the track's already computed EditPlate rectangle, plus
    ''' EditPlate.DefectLength, DefectWidth and PlateDimens, so those must be set first. Each defect
    ''' becomes a DefectLength by DefectWidth rectangle: X follows its Distance, and Y steps by
    ''' channel. TopSide chooses whether channels are stacked from the track's top or bottom edge;
    ''' ToRight chooses whether X is measured from the left or right plate edge.
    ''' </summary>
    Private Sub VertEditTransEditDefects(TopSide As Boolean, ToRight As Boolean, Row As Integer, Plate As Integer, Trans As Integer)
        Dim DefArrLen As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr.Length
        ' ReDim without Preserve replaces earlier defect rectangles. A track with no defects ends
        ' with an empty array, and TrackLength below is then left as it was.
        ReDim SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefArrLen - 1)

        ' CInt rounds the plate edges to whole numbers before they enter the Double arithmetic
        ' below.
        Dim PlateBottom As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Bottom)
        Dim PlateLeft As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Left)
        Dim PlateTop As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Top)
        Dim PlateRight As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Right)
        Dim ReDoRow As Integer = Row - 1
        Dim ReDoPlate As Integer = Plate - 1

        Dim DefectCtr As Integer
        Dim chanWidth As Double = (SinglePlateStruct.EditPlate.Scale * CommonAtt.DefectWidthinMM) * CommonAtt.NumberOfChannelsToConsume
        ' Unlike the track layout, the offset here starts at one full chanWidth instead of 0, so
        ' even without a plate offset the defects are shifted by one channel block. Example:
        ' chanWidth 10 and an offsetOfTracks of 3 give 10 - 30 = -20.
        Dim widthOffset As Double = chanWidth
        Dim DefLoss As Double
        Dim defY As Double
        Dim defX As Double
        Dim DefChan As Integer

        ' Same condition and millimetre-to-channel conversion as in FillEditTransEditDefects, so
        ' both methods shift by the same number of channels.
        If TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).FloormapDataWidthOffset > 0 And CommonAtt.MachineUsed <> MachineType.VS2 Then
            Dim offsetOfTracks As Double = TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).FloormapDataWidthOffset / CommonAtt.DefectWidthinMM_3D
            widthOffset -= offsetOfTracks * chanWidth
        End If

        If TopSide Then
            Select Case ToRight

                Case True
                    For DefectCtr = 0 To DefArrLen - 1

                        Dim dist As Integer = TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).Transverse(Trans).DefectArr(DefectCtr).Distance
                        DefChan = TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).Transverse(Trans).DefectArr(DefectCtr).Channel
                        ' defX is the defect's distance relative to the track's start, DistanceY,
                        ' scaled to screen units.
                        defX = (dist - TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).Transverse(Trans).DistanceY) * SinglePlateStruct.EditPlate.Scale

                        ' Loss and channel are copied unchanged, so each drawn rectangle carries
                        ' its source values.
                        SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefectCtr).Loss = TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).Transverse(Trans).DefectArr(DefectCtr).Loss
                        SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefectCtr).Channel = DefChan
                        ' TrackLength gets the same value on every pass. It is written only when
                        ' the track has at least one defect.
                        SinglePlateStruct.EditPlate.Trans(Trans).TrackLength = TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).Transverse(Trans).Length
                        ' Adding DistanceY back cancels the subtraction in defX, so X is PlateLeft
                        ' plus Distance scaled. Example: PlateLeft 40, Scale 0.5 and Distance 600
                        ' give X 340, whatever DistanceY is.
                        SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefectCtr).Rect.X = PlateLeft + defX + (TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).Transverse(Trans).DistanceY * SinglePlateStruct.EditPlate.Scale)
                        ' Channel 1 sits at the track's top edge and each higher channel one
                        ' DefectWidth lower; widthOffset is then added. Example: Rect.Top 100,
                        ' DefectWidth 4, channel 3 and widthOffset 10 give Y 118.
                        defY = (SinglePlateStruct.EditPlate.Trans(Trans).Rect.Top + (SinglePlateStruct.EditPlate.DefectWidth * (DefChan - 1))) + widthOffset
                        SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefectCtr).Rect.Y = defY
                        SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefectCtr).Rect.Width = SinglePlateStruct.EditPlate.DefectLength
                        SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefectCtr).Rect.Height = SinglePlateStruct.EditPlate.DefectWidth
                    Next
                Case False
                    For DefectCtr = 0 To DefArrLen - 1
                        Dim dist As Integer = TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).Transverse(Trans).DefectArr(DefectCtr).Distance
                        DefChan = TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).Transverse(Trans).DefectArr(DefectCtr).Channel
                        defX = (dist - TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).Transverse(Trans).DistanceY) * SinglePlateStruct.EditPlate.Scale
                        SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefectCtr).Loss = TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).Transverse(Trans).DefectArr(DefectCtr).Loss
                        SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefectCtr).Channel = DefChan
                        SinglePlateStruct.EditPlate.Trans(Trans).TrackLength = TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).Transverse(Trans).Length
                        ' Mirrored from the right edge: subtracting DefectLength puts the defect's
                        ' right edge at Distance, scaled, from PlateRight, with DistanceY again
                        ' cancelling out. Example: PlateRight 800, Scale 0.5, Distance 600 and
                        ' DefectLength 6 give X 494.
                        SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefectCtr).Rect.X = PlateRight - defX - SinglePlateStruct.EditPlate.DefectLength - (TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).Transverse(Trans).DistanceY * SinglePlateStruct.EditPlate.Scale)
                        ' Here the channel is not reduced by one and widthOffset is subtracted, so
                        ' channel 1 starts one DefectWidth below the track top. Example: Rect.Top
                        ' 100, DefectWidth 4, channel 3 and widthOffset 10 give Y 102.
                        defY = (SinglePlateStruct.EditPlate.Trans(Trans).Rect.Top + (SinglePlateStruct.EditPlate.DefectWidth * (DefChan))) - widthOffset
                        SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefectCtr).Rect.Y = defY
                        SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefectCtr).Rect.Width = SinglePlateStruct.EditPlate.DefectLength
                        SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefectCtr).Rect.Height = SinglePlateStruct.EditPlate.DefectWidth
                    Next
            End Select
        Else
            ' Bottom side: channel positions are measured upward from the track's bottom edge.
            Select Case ToRight
                Case True
                    For DefectCtr = 0 To DefArrLen - 1
                        Dim dist As Integer = TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).Transverse(Trans).DefectArr(DefectCtr).Distance
                        DefChan = TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).Transverse(Trans).DefectArr(DefectCtr).Channel
                        defX = (dist - TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).Transverse(Trans).DistanceY) * SinglePlateStruct.EditPlate.Scale

                        SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefectCtr).Loss = TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).Transverse(Trans).DefectArr(DefectCtr).Loss
                        SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefectCtr).Channel = DefChan
                        SinglePlateStruct.EditPlate.Trans(Trans).TrackLength = TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).Transverse(Trans).Length
                        ' As in the top-side left case, except that the rectangle starts one
                        ' DefectLength further right. Example: PlateLeft 40, Scale 0.5, Distance
                        ' 600 and DefectLength 6 give X 346.
                        SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefectCtr).Rect.X = PlateLeft + defX + SinglePlateStruct.EditPlate.DefectLength + (TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).Transverse(Trans).DistanceY * SinglePlateStruct.EditPlate.Scale)
                        ' Channels are counted back from (18 - 1): channel 17 lands at the track's
                        ' bottom edge, and each lower channel sits one DefectWidth higher, before
                        ' widthOffset is subtracted. Example: Rect.Bottom 500, DefectWidth 4,
                        ' channel 15 and widthOffset 10 give 500 - 8 - 10 = 482.
                        defY = (SinglePlateStruct.EditPlate.Trans(Trans).Rect.Bottom - (SinglePlateStruct.EditPlate.DefectWidth * ((18 - 1) - DefChan))) - widthOffset
                        SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefectCtr).Rect.Y = defY
                        SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefectCtr).Rect.Width = SinglePlateStruct.EditPlate.DefectLength
                        SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefectCtr).Rect.Height = SinglePlateStruct.EditPlate.DefectWidth
                    Next
                Case False
                    For DefectCtr = 0 To DefArrLen - 1
                        Dim dist As Integer = TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).Transverse(Trans).DefectArr(DefectCtr).Distance
                        DefChan = TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).Transverse(Trans).DefectArr(DefectCtr).Channel
                        defX = (dist - TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).Transverse(Trans).DistanceY) * SinglePlateStruct.EditPlate.Scale
                        SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefectCtr).Loss = TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).Transverse(Trans).DefectArr(DefectCtr).Loss
                        SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefectCtr).Channel = DefChan
                        SinglePlateStruct.EditPlate.Trans(Trans).TrackLength = TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).Transverse(Trans).Length
                        ' Same right-edge X as the top-side right case, with the defect's right
                        ' edge at Distance, scaled, from PlateRight.
                        SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefectCtr).Rect.X = PlateRight - defX - SinglePlateStruct.EditPlate.DefectLength - (TankData.Tank.Row(ReDoRow).Plates(ReDoPlate).Transverse(Trans).DistanceY * SinglePlateStruct.EditPlate.Scale)
                        ' Channel n sits n DefectWidths above the track's bottom edge, less
                        ' widthOffset. Example: Rect.Bottom 500, DefectWidth 4, channel 3 and
                        ' widthOffset 10 give Y 478.
                        defY = (SinglePlateStruct.EditPlate.Trans(Trans).Rect.Bottom - (SinglePlateStruct.EditPlate.DefectWidth * DefChan)) - widthOffset
                        SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefectCtr).Rect.Y = defY
                        SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefectCtr).Rect.Width = SinglePlateStruct.EditPlate.DefectLength
                        SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefectCtr).Rect.Height = SinglePlateStruct.EditPlate.DefectWidth
                    Next
            End Select
        End If


    End Sub

End Class
