' Converts the defects recorded for one plate, each given by track, channel and distance, into
' drawing rectangles held in SinglePlateStruct.EditPlate. A single width-offset shift is worked
' out first and then enters every placement formula. After that, tracks are handled one at a time:
' each track's Defects array is resized to match its source, anchor edges are taken from the track
' and plate outlines, and a nested choice of orientation, datum corner, scan method, Raster track
' parity and machine model picks the one formula used for every defect of that track. Many
' branches repeat the same formula line for line, so there are far fewer distinct layouts than
' branches.
Imports Newtonsoft.Json
Imports System.Drawing.Drawing2D

Partial Public Class DrawPlate
    Inherits FillGraphicData


    ''' <summary>
    ''' Fills SinglePlateStruct.EditPlate.Track(n).Defects with the Loss, Channel and drawing
    ''' rectangle of each recorded defect of one plate. It reads the EditPlate track rectangles,
    ''' PlateDimens, Scale, DefectWidth and DefectLength, so these must already be laid out for the
    ''' same plate. Results go into the shared EditPlate and nothing is returned.
    ''' </summary>
    Private Sub FillEditDefectCoordinates(ByVal Row As Int32, ByVal Plate As Int32, ByVal NoOfTRacks As Integer)
        ' Defect indexes the source DefectArr and the track's EditPlate Defects together, so the
        ' nth recorded defect always fills the nth rectangle slot and the source order is kept.
        ' Track likewise indexes both the plate's Track array and EditPlate.Track, so the two must
        ' stay aligned track for track.
        Dim Track, Defect As Int32
        ' DefectCount is set anew for every track that has a DefectArr, either to its length or to
        ' 0 when the read fails. No count carries over from a previous track, and a track without
        ' a DefectArr never reads it.
        Dim DefectCount As Int32

        ' These strings, and the scan method below, are read once before the track loop, so every
        ' track of the plate sees the same orientation, datum and scan method. Only Raster parity
        ' can change the chosen branch from one track to the next.
        Dim PlateOrient, DatumDirection As String
        ' PlateOrient must be "H" or "V", the datum "BR", "BL", "TL" or "TR", and the scan method
        ' "Fixed" or "Raster". Any other value still resizes the defect array but places no
        ' rectangles.
        PlateOrient = TankData.Tank.Row(Row).Plates(Plate).PlateOrientation
        ' TankDatum is converted to text so the corner can be matched as a string. The conversion
        ' runs once per call, not once per track.
        DatumDirection = TankData.Tank.Row(Row).Plates(Plate).TankDatum.ToString()
        ' Upper-casing lets a datum held in lower or mixed case, such as "br" or "Tl", still reach
        ' the "BR" or "TL" branch below.
        DatumDirection = DatumDirection.ToUpper()
        Dim ScanningMehtodUsed As String
        ScanningMehtodUsed = TankData.Tank.Row(Row).Plates(Plate).ScanMethod.ToString()
        ScanningMehtodUsed.ToUpper()
        Dim EditPlate As New SinglePlateStruct

        ' DefectDistance is an Int32, so the DefectX computed from it is always a whole multiple
        ' of Scale. With Scale 2, DefectX can be 38, 40 or 42 but never 41.
        Dim DefectDistance As Int32
        ' MultiFactorYOffset carries the width-offset shift into every formula, applied to Y on
        ' horizontal plates and to X on vertical ones. MultiFactorXOffset appears in the
        ' right-anchored X formulas of horizontal plates and in every Y formula of vertical
        ' plates.
        Dim MultiFactorXOffset, MultiFactorYOffset As Double
        ' Both start at 0, and MultiFactorYOffset is reassigned only inside the offset block
        ' below. So a plate whose offset is 0 or negative, and every plate on an NS_7 machine, is
        ' placed with no shift at all.
        MultiFactorXOffset = 0
        MultiFactorYOffset = 0
        ' These hold whole numbers taken from the track or plate outlines, and every anchor edge
        ' used below is one of them. Only Scale, DefectWidth, DefectLength and the offset can
        ' bring a fraction into a rectangle's position.
        Dim DefectTop, DefectLeft, DefectBottom, DefectRight, DefectChannel As Int32
        ' DefectX is the scaled distance along the scan: it sets X on horizontal plates and Y on
        ' vertical ones. DefectY is a scratch value that is written into Rect.Y as soon as it is
        ' computed.
        Dim DefectX, DefectY As Double
        ' PlateWidth is assigned only in the first orientation Select Case. It is read only by the
        ' horizontal bottom-left formulas and the odd bottom-right Raster formulas, where it is
        ' subtracted from DefectTop.
        Dim PlateWidth As Double
        '----Start-- Offset Adjustment


        If ((TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset > 0) And (CommonAtt.MachineUsed <> MachineType.NS_7)) Then
            ' Reached only when the plate's offset is strictly greater than 0 and the machine is
            ' not NS_7. The two tests are joined with And, so both are evaluated even when the
            ' first one is false.
            Dim resultmm As Double
            ' resultmm may be fractional. Example: offset 20 over DefectWidthinMM_3D 15 gives
            ' 1.333…, and with DefectWidth 6 MultiFactorYOffset becomes -8, a shift that is not a
            ' whole multiple of one channel's DefectWidth.
            resultmm = TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset / Common.CommonAtt.DefectWidthinMM_3D
            ' Turns the width offset into drawing units by counting how many defect widths it
            ' covers, and stores the result as a negative number. Example: offset 30 over
            ' DefectWidthinMM_3D 15 gives 2, and with DefectWidth 5 MultiFactorYOffset becomes
            ' -10. Formulas that subtract it then move a defect 10 toward larger coordinates, and
            ' formulas that add it move it 10 toward smaller ones. On vertical plates it shifts X
            ' instead of Y.
            MultiFactorYOffset = MultiFactorYOffset - (resultmm * SinglePlateStruct.EditPlate.DefectWidth)

        End If

        ' The bound is inclusive, so tracks 0 through NoOfTRacks are visited, NoOfTRacks + 1 in
        ' all. Both the plate's Track array and EditPlate.Track need at least that many entries.
        For Track = 0 To NoOfTRacks
            ' A track whose DefectArr is Nothing is skipped entirely, and its EditPlate defects
            ' keep their previous contents and size.
            If (TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr IsNot Nothing) Then
                ' The Try covers only the length read. An exception raised later, in the placement
                ' loops, leaves this method with the earlier tracks already filled, the current
                ' track partly filled and the later tracks untouched.
                Try
                    ' Length counts every entry of DefectArr, and each entry gets one rectangle
                    ' slot in the resize below.
                    DefectCount = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr.Length

                Catch ex As Exception
                    ' A failure while reading the length counts as no defects. The array is then
                    ' resized to empty and none of the loops below run for this track.
                    DefectCount = 0
                End Try

                ' ReDim Preserve keeps existing entries. A longer array keeps the old rectangles
                ' at the front, a shorter one drops the tail, and a count of 0 gives an empty
                ' array. Entries are rewritten only when orientation, datum and scan method each
                ' match a case below. Otherwise they keep whatever this array held before.
                ReDim Preserve SinglePlateStruct.EditPlate.Track(Track).Defects(DefectCount - 1)
                ' DefectTop takes the track rectangle's Bottom and DefectBottom takes its Top.
                ' Every formula below depends on this pairing. For example, DefectTop - PlateWidth
                ' gives back the track's Top only when Bottom is not smaller than Top.
                DefectTop = CInt(SinglePlateStruct.EditPlate.Track(Track).Rect.Bottom)
                ' CInt rounds a fractional edge to the nearest whole number, halves to even, so an
                ' edge at 300.5 becomes 300 and one at 301.5 becomes 302. An edge beyond the Int32
                ' range raises an OverflowException, which the Try above does not cover.
                DefectRight = CInt(SinglePlateStruct.EditPlate.Track(Track).Rect.Right)
                ' At this point DefectLeft and DefectRight are the track's own edges. The
                ' horizontal case below replaces them with the plate's edges, and the vertical
                ' case keeps them.
                DefectLeft = CInt(SinglePlateStruct.EditPlate.Track(Track).Rect.Left)
                ' If the orientation matches neither case below, these four keep the track's
                ' edges. No formula reads them then, because the placement Select Case has no
                ' branch for that orientation either.
                DefectBottom = CInt(SinglePlateStruct.EditPlate.Track(Track).Rect.Top)

                ' On a horizontal plate a defect may sit anywhere along the whole plate length, so
                ' left and right come from the plate outline while top and bottom stay those of
                ' the track. A vertical plate does the reverse.
                Select Case PlateOrient
                    Case "H"
                        ' Example: with plate Left 100 and Right 700, a track spanning only 300 to
                        ' 500 still measures right-anchored defects back from 700 and
                        ' left-anchored ones forward from 100.
                        DefectRight = CInt(SinglePlateStruct.EditPlate.PlateDimens.Right)
                        DefectLeft = CInt(SinglePlateStruct.EditPlate.PlateDimens.Left)
                        ' PlateWidth is the track's height here. Example: track Top 300 and Bottom
                        ' 400 give 100.
                        PlateWidth = Math.Abs(DefectBottom - DefectTop)

                    ' The plate's Bottom goes into DefectTop and its Top into DefectBottom, the
                    ' same crossed pairing used for the track edges above. Formulas written
                    ' against DefectTop therefore start from the plate's Bottom on vertical
                    ' plates.
                    Case "V"

                        ' Example: plate Top 50 and Bottom 600 give DefectTop 600 and DefectBottom
                        ' 50, while DefectLeft and DefectRight stay at the track's edges, say 100
                        ' and 200.
                        DefectTop = CInt(SinglePlateStruct.EditPlate.PlateDimens.Bottom)
                        DefectBottom = CInt(SinglePlateStruct.EditPlate.PlateDimens.Top)
                        ' On a vertical plate PlateWidth is the track's width, though no vertical
                        ' formula below reads it.
                        PlateWidth = Math.Abs(DefectRight - DefectLeft)

                End Select
                ' The anchors chosen above stay fixed for the whole track. This nested dispatch
                ' picks one formula by orientation, then datum, then scan method, and applies it
                ' unchanged to every defect of the track.
                Select Case PlateOrient
                    ' Horizontal plates shift every recorded Distance by 7.5 before rounding, and
                    ' size each rectangle DefectLength along X by DefectWidth along Y.
                    Case "H"
                        ' Across the horizontal corners, the bottom-right and top-right Fixed
                        ' placements are identical. The bottom-left and top-left Fixed placements
                        ' share their X formula and differ on Y only on NS_7.
                        Select Case DatumDirection
                            ' Bottom-right Fixed placement is right-anchored along the plate. It
                            ' stacks channels one DefectWidth apart, starting at the track's
                            ' Bottom edge and moving toward smaller Y.
                            Case "BR"
                                Select Case ScanningMehtodUsed
                                    Case "Fixed"
                                        ' Every defect of the track is placed from the same
                                        ' anchors, so only Distance and Channel vary from one pass
                                        ' of this loop to the next.
                                        For Defect = 0 To DefectCount - 1

                                            ' Horizontal plates shift the recorded distance by 7.5
                                            ' before rounding. Math.Round without a mode rounds
                                            ' halves to even. So Distance 12 gives 19.5 → 20,
                                            ' Distance 13 gives 20.5 → 20, and Distance 12.6 gives
                                            ' 20.1 → 20. Two neighbouring distances can therefore
                                            ' land on the same DefectDistance.
                                            DefectDistance = CInt(System.Math.Round(TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Distance + 7.5))
                                            ' Channel is copied as stored and used unchecked as
                                            ' the multiplier of DefectWidth. Example: with track
                                            ' Top 300, Bottom 400 and DefectWidth 5, channel 25 on
                                            ' a model other than NS_7 gives Y 270, beyond the
                                            ' track's Top.
                                            DefectChannel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Channel
                                            ' DefectX turns the loop count into drawing units.
                                            ' Example: DefectDistance 20 at Scale 2 gives 40.
                                            DefectX = DefectDistance * SinglePlateStruct.EditPlate.Scale
                                            ' Loss is copied from the record unchanged and plays
                                            ' no part in where the rectangle goes.
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Loss
                                            ' The stored Channel is the raw source value, so NS_7
                                            ' and the other models keep the same number for a
                                            ' defect even where they place it one DefectWidth
                                            ' apart.
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Channel = DefectChannel
                                            ' Right datum: the distance is measured leftward from
                                            ' the plate's right edge. Example: Right 700 and
                                            ' DefectX 40 give X 660, so the rectangle spans 660 to
                                            ' 660 + DefectLength. MultiFactorXOffset holds 0
                                            ' throughout this method.
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectRight - DefectX + MultiFactorXOffset
                                            ' NS_7 places each channel one width further from
                                            ' DefectTop than the other models: channel × width
                                            ' against (channel + 1) × width. NS_7 channel 1 and
                                            ' another model's channel 0 both sit flush against the
                                            ' edge.
                                            If CommonAtt.MachineUsed = MachineType.NS_7 Then
                                                ' On NS_7 MultiFactorYOffset is always 0, because
                                                ' the offset block is skipped for that model. The
                                                ' offset term in every NS_7 branch of this method
                                                ' therefore has no effect.
                                                DefectY = DefectTop - (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) - MultiFactorYOffset
                                            Else
                                                ' Example: DefectTop 400, DefectWidth 5, channel 3.
                                                ' NS_7 gives 400 - 15 = 385; another model gives 400
                                                ' - 20 = 380, then 390 after subtracting an offset
                                                ' of -10.
                                                DefectY = DefectTop - (SinglePlateStruct.EditPlate.DefectWidth * (DefectChannel + 1)) - MultiFactorYOffset
                                            End If

                                            ' Rect.Y is the rectangle's top, so the rectangle
                                            ' spans DefectY to DefectY + DefectWidth. Example:
                                            ' DefectTop 400, DefectWidth 5 and channel 0 on a
                                            ' model other than NS_7, with no offset, give 395 to
                                            ' 400.
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Y = DefectY
                                            ' Width and Height come from EditPlate for every
                                            ' defect, so all rectangles of a plate share one size
                                            ' and only their position depends on the record.
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Width = SinglePlateStruct.EditPlate.DefectLength
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Height = SinglePlateStruct.EditPlate.DefectWidth
                                        Next

                                    ' Raster tracks alternate. Even tracks use the same placement
                                    ' as the Fixed case of this datum, and odd tracks use the
                                    ' mirrored placement from the opposite edges.
                                    Case "Raster"
                                        ' IEEERemainder(Track, 2) returns 1 or -1 for an odd track
                                        ' and 0 for an even one. The If treats any nonzero Double
                                        ' as True. So odd tracks (1, 3, 5 …) take this first
                                        ' branch, and even tracks, including track 0, take the
                                        ' Else branch. Track 3 gives -1, which still counts as
                                        ' True.
                                        If System.Math.IEEERemainder(Convert.ToDouble(Track), 2) Then
                                            ' Odd bottom-right Raster tracks measure from the
                                            ' plate's Left edge instead of its Right, so
                                            ' successive tracks alternate ends of the plate.
                                            For Defect = 0 To DefectCount - 1
                                                DefectDistance = CInt(System.Math.Round(TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Distance + 7.5))
                                                DefectChannel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Channel
                                                DefectX = DefectDistance * SinglePlateStruct.EditPlate.Scale
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Loss
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Channel = DefectChannel
                                                ' Left-anchored: the rectangle's right edge lands at
                                                ' DefectLeft + DefectX. Example: Left 100, DefectX
                                                ' 40 and DefectLength 8 give X 132, spanning 132 to
                                                ' 140.
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectLeft + (DefectX) - SinglePlateStruct.EditPlate.DefectLength
                                                ' Both branches compute the same value, so on odd
                                                ' bottom-right Raster tracks NS_7 and the other
                                                ' models place defects identically.
                                                If CommonAtt.MachineUsed = MachineType.NS_7 Then
                                                    ' Channels count from the track's Top edge toward
                                                    ' larger Y. Example: Top 300, Bottom 400 (PlateWidth
                                                    ' 100), DefectWidth 5, channel 3 give 315, before
                                                    ' the offset is added.
                                                    DefectY = DefectTop - PlateWidth + (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) + MultiFactorYOffset
                                                Else
                                                    DefectY = DefectTop - PlateWidth + (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) + MultiFactorYOffset
                                                End If

                                                ' Example for a model other than NS_7: track Top
                                                ' 300, Bottom 400, DefectWidth 5, channel 2 and an
                                                ' offset of -10 give 400 - 100 + 10 - 10 = 300, so
                                                ' here the offset cancels the channel step.
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Y = DefectY
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Width = SinglePlateStruct.EditPlate.DefectLength
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Height = SinglePlateStruct.EditPlate.DefectWidth
                                            Next

                                        Else
                                            ' Example: with Right 700, Left 100, Scale 2,
                                            ' DefectLength 8 and Distance 12, the defect lands at
                                            ' X 660 on track 0 and at X 132 on track 1. The same
                                            ' distance thus sits at opposite ends on neighbouring
                                            ' tracks.
                                            For Defect = 0 To DefectCount - 1
                                                DefectDistance = CInt(System.Math.Round(TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Distance + 7.5))
                                                DefectChannel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Channel
                                                ' DefectX on even tracks is computed exactly as on
                                                ' odd ones; only the anchor it is applied to
                                                ' differs.
                                                DefectX = DefectDistance * SinglePlateStruct.EditPlate.Scale
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Loss
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Channel = DefectChannel
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectRight - DefectX + MultiFactorXOffset
                                                If CommonAtt.MachineUsed = MachineType.NS_7 Then
                                                    DefectY = DefectTop - (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) - MultiFactorYOffset
                                                Else
                                                    DefectY = DefectTop - (SinglePlateStruct.EditPlate.DefectWidth * (DefectChannel + 1)) - MultiFactorYOffset
                                                End If

                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Y = DefectY
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Width = SinglePlateStruct.EditPlate.DefectLength
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Height = SinglePlateStruct.EditPlate.DefectWidth
                                            Next
                                        End If
                                End Select

                            ' Taken together, bottom-left gives the bottom-right layout with
                            ' Raster parity swapped: even bottom-left tracks are placed like odd
                            ' bottom-right ones, and odd bottom-left tracks like even bottom-right
                            ' ones.
                            Case "BL"
                                Select Case ScanningMehtodUsed
                                    Case "Fixed"
                                        For Defect = 0 To DefectCount - 1
                                            DefectDistance = CInt(System.Math.Round(TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Distance + 7.5))
                                            DefectChannel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Channel
                                            DefectX = DefectDistance * SinglePlateStruct.EditPlate.Scale
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Loss
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Channel = DefectChannel
                                            ' The bottom-left datum uses the placement of odd
                                            ' bottom-right Raster tracks: left-anchored along the
                                            ' plate, with channels counted from the track's Top
                                            ' edge.
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectLeft + (DefectX) - SinglePlateStruct.EditPlate.DefectLength
                                            ' Both branches are identical, so bottom-left Fixed
                                            ' placement is the same on every machine model apart
                                            ' from the offset, which NS_7 never receives.
                                            If CommonAtt.MachineUsed = MachineType.NS_7 Then
                                                DefectY = DefectTop - PlateWidth + (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) + MultiFactorYOffset
                                            Else
                                                DefectY = DefectTop - PlateWidth + (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) + MultiFactorYOffset
                                            End If


                                            ' Example: Left 100, Scale 2, Distance 12,
                                            ' DefectLength 8, track Top 300 and Bottom 400, and
                                            ' channel 4 with no offset give a rectangle from X 132
                                            ' to 140 and from Y 320 to 325.
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Y = DefectY
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Width = SinglePlateStruct.EditPlate.DefectLength
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Height = SinglePlateStruct.EditPlate.DefectWidth
                                        Next
                                    Case "Raster"
                                        ' Odd bottom-left Raster tracks take the bottom-right
                                        ' Fixed placement: right-anchored, with channels counted
                                        ' back from DefectTop.
                                        If System.Math.IEEERemainder(Convert.ToDouble(Track), 2) Then
                                            ' This loop matches the bottom-right Fixed loop
                                            ' formula for formula, including the NS_7 channel
                                            ' step.
                                            For Defect = 0 To DefectCount - 1
                                                DefectDistance = CInt(System.Math.Round(TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Distance + 7.5))
                                                DefectChannel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Channel
                                                DefectX = DefectDistance * SinglePlateStruct.EditPlate.Scale
                                                ' Loss and Channel are copied the same way in every
                                                ' branch, so only the rectangle depends on corner,
                                                ' scan method and parity.
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Loss
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Channel = DefectChannel
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectRight - DefectX + MultiFactorXOffset
                                                If CommonAtt.MachineUsed = MachineType.NS_7 Then
                                                    DefectY = DefectTop - (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) - MultiFactorYOffset
                                                Else
                                                    DefectY = DefectTop - (SinglePlateStruct.EditPlate.DefectWidth * (DefectChannel + 1)) - MultiFactorYOffset
                                                End If

                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Y = DefectY
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Width = SinglePlateStruct.EditPlate.DefectLength
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Height = SinglePlateStruct.EditPlate.DefectWidth
                                            Next

                                        Else
                                            ' Even bottom-left Raster tracks repeat the
                                            ' bottom-left Fixed placement.
                                            For Defect = 0 To DefectCount - 1
                                                DefectDistance = CInt(System.Math.Round(TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Distance + 7.5))
                                                DefectChannel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Channel
                                                DefectX = DefectDistance * SinglePlateStruct.EditPlate.Scale
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Loss
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Channel = DefectChannel
                                                ' Example: Left 100, Scale 2, DefectDistance 20 and
                                                ' DefectLength 8 give X 132. A larger DefectLength
                                                ' moves the rectangle's left edge further left,
                                                ' while its right edge stays at 140.
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectLeft + (DefectX) - SinglePlateStruct.EditPlate.DefectLength
                                                If CommonAtt.MachineUsed = MachineType.NS_7 Then
                                                    DefectY = DefectTop - PlateWidth + (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) + MultiFactorYOffset
                                                Else
                                                    DefectY = DefectTop - PlateWidth + (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) + MultiFactorYOffset
                                                End If

                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Y = DefectY
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Width = SinglePlateStruct.EditPlate.DefectLength
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Height = SinglePlateStruct.EditPlate.DefectWidth
                                            Next
                                        End If
                                End Select
                            ' Top-left places odd Raster tracks with the right-anchored layout,
                            ' and even ones, track 0 included, with its own Fixed layout. It keeps
                            ' the same parity pattern as bottom-left.
                            Case "TL"
                                Select Case ScanningMehtodUsed
                                    Case "Fixed"
                                        For Defect = 0 To DefectCount - 1
                                            DefectDistance = CInt(System.Math.Round(TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Distance + 7.5))
                                            DefectChannel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Channel
                                            DefectX = DefectDistance * SinglePlateStruct.EditPlate.Scale
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Loss
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Channel = DefectChannel
                                            ' The top-left datum is left-anchored along the plate
                                            ' like the bottom-left one, but counts channels from
                                            ' DefectBottom.
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectLeft + (DefectX) - SinglePlateStruct.EditPlate.DefectLength
                                            If CommonAtt.MachineUsed = MachineType.NS_7 Then
                                                ' NS_7 uses channel - 1 and the other models use
                                                ' channel. Example: track Top 300, DefectWidth 5,
                                                ' channel 3 give 310 for NS_7 and 315 otherwise. For
                                                ' the other models this matches the bottom-left
                                                ' formula whenever the track's Bottom is not above
                                                ' its Top.
                                                DefectY = DefectBottom + (SinglePlateStruct.EditPlate.DefectWidth * (DefectChannel - 1)) + MultiFactorYOffset
                                            Else
                                                ' With no offset, a model other than NS_7 puts
                                                ' channel 0 at DefectBottom, so it fills the first
                                                ' DefectWidth band from the track's Top edge toward
                                                ' larger Y.
                                                DefectY = DefectBottom + (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) + MultiFactorYOffset
                                            End If

                                            ' Example: NS_7 channel 0 with track Top 300 and
                                            ' DefectWidth 5 gives Y 295. The rectangle then spans
                                            ' 295 to 300, just outside the track's Top edge when
                                            ' Top is the smaller value.
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Y = DefectY
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Width = SinglePlateStruct.EditPlate.DefectLength
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Height = SinglePlateStruct.EditPlate.DefectWidth
                                        Next

                                    Case "Raster"
                                        ' Odd top-left Raster tracks take the right-anchored
                                        ' bottom-right Fixed placement.
                                        If System.Math.IEEERemainder(Convert.ToDouble(Track), 2) Then
                                            For Defect = 0 To DefectCount - 1
                                                DefectDistance = CInt(System.Math.Round(TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Distance + 7.5))
                                                DefectChannel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Channel
                                                DefectX = DefectDistance * SinglePlateStruct.EditPlate.Scale
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Loss
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Channel = DefectChannel
                                                ' Odd top-left tracks measure along the plate from
                                                ' its Right edge, so their distance runs the
                                                ' opposite way from the tracks before and after
                                                ' them.
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectRight - DefectX + MultiFactorXOffset
                                                If CommonAtt.MachineUsed = MachineType.NS_7 Then
                                                    DefectY = DefectTop - (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) - MultiFactorYOffset
                                                Else
                                                    DefectY = DefectTop - (SinglePlateStruct.EditPlate.DefectWidth * (DefectChannel + 1)) - MultiFactorYOffset
                                                End If

                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Y = DefectY
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Width = SinglePlateStruct.EditPlate.DefectLength
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Height = SinglePlateStruct.EditPlate.DefectWidth
                                            Next

                                        Else
                                            ' Even top-left Raster tracks repeat the top-left
                                            ' Fixed placement, including NS_7's channel - 1 step.
                                            For Defect = 0 To DefectCount - 1
                                                DefectDistance = CInt(System.Math.Round(TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Distance + 7.5))
                                                DefectChannel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Channel
                                                DefectX = DefectDistance * SinglePlateStruct.EditPlate.Scale
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Loss
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Channel = DefectChannel
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectLeft + (DefectX) - SinglePlateStruct.EditPlate.DefectLength
                                                If CommonAtt.MachineUsed = MachineType.NS_7 Then
                                                    DefectY = DefectBottom + (SinglePlateStruct.EditPlate.DefectWidth * (DefectChannel - 1)) + MultiFactorYOffset
                                                Else
                                                    DefectY = DefectBottom + (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) + MultiFactorYOffset
                                                End If

                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Y = DefectY
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Width = SinglePlateStruct.EditPlate.DefectLength
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Height = SinglePlateStruct.EditPlate.DefectWidth
                                            Next
                                        End If
                                End Select
                            ' The top-right datum's Fixed placement is the same as the
                            ' bottom-right one.
                            Case "TR"
                                ' Top-right is the top-left layout with Raster parity swapped. Odd
                                ' top-right tracks take the top-left Fixed placement, and even
                                ' ones take the right-anchored placement that top-left uses for
                                ' odd tracks.
                                Select Case ScanningMehtodUsed
                                    Case "Fixed"
                                        For Defect = 0 To DefectCount - 1
                                            DefectDistance = CInt(System.Math.Round(TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Distance + 7.5))
                                            DefectChannel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Channel
                                            DefectX = DefectDistance * SinglePlateStruct.EditPlate.Scale
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Loss
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Channel = DefectChannel
                                            ' Example: Right 700, Scale 1.5 and Distance 20 give
                                            ' 27.5, which rounds to the even 28. That yields
                                            ' DefectX 42 and X 658.
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectRight - DefectX + MultiFactorXOffset
                                            If CommonAtt.MachineUsed = MachineType.NS_7 Then
                                                DefectY = DefectTop - (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) - MultiFactorYOffset
                                            Else
                                                ' Example for a model other than NS_7 with an offset
                                                ' of -10: DefectTop 400, DefectWidth 5 and channel 0
                                                ' give 400 - 5 + 10 = 405. The rectangle then spans
                                                ' 405 to 410, past the track's Bottom edge at 400.
                                                DefectY = DefectTop - (SinglePlateStruct.EditPlate.DefectWidth * (DefectChannel + 1)) - MultiFactorYOffset
                                            End If

                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Y = DefectY
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Width = SinglePlateStruct.EditPlate.DefectLength
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Height = SinglePlateStruct.EditPlate.DefectWidth
                                        Next

                                    Case "Raster"
                                        ' Odd top-right Raster tracks are left-anchored and count
                                        ' channels from DefectBottom.
                                        If System.Math.IEEERemainder(Convert.ToDouble(Track), 2) Then
                                            For Defect = 0 To DefectCount - 1
                                                DefectDistance = CInt(System.Math.Round(TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Distance + 7.5))
                                                DefectChannel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Channel
                                                DefectX = DefectDistance * SinglePlateStruct.EditPlate.Scale
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Loss
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Channel = DefectChannel
                                                ' Example: Left 100, Scale 1.5, DefectDistance 28
                                                ' and DefectLength 8 give X 134, so the rectangle
                                                ' ends at 142.
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectLeft + (DefectX) - SinglePlateStruct.EditPlate.DefectLength
                                                ' As in the top-left Fixed case, NS_7 uses channel - 1
                                                ' and the other models use channel.
                                                If CommonAtt.MachineUsed = MachineType.NS_7 Then
                                                    DefectY = DefectBottom + (SinglePlateStruct.EditPlate.DefectWidth * (DefectChannel - 1)) + MultiFactorYOffset
                                                Else
                                                    DefectY = DefectBottom + (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) + MultiFactorYOffset
                                                End If

                                                ' Example for a model other than NS_7: track Top
                                                ' 300, DefectWidth 5, channel 1 and an offset of -10
                                                ' give 300 + 5 - 10 = 295.
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Y = DefectY
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Width = SinglePlateStruct.EditPlate.DefectLength
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Height = SinglePlateStruct.EditPlate.DefectWidth
                                            Next

                                        Else
                                            ' Even top-right Raster tracks repeat the
                                            ' right-anchored Fixed placement.
                                            For Defect = 0 To DefectCount - 1
                                                DefectDistance = CInt(System.Math.Round(TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Distance + 7.5))
                                                DefectChannel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Channel
                                                DefectX = DefectDistance * SinglePlateStruct.EditPlate.Scale
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Loss
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Channel = DefectChannel
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectRight - DefectX + MultiFactorXOffset
                                                If CommonAtt.MachineUsed = MachineType.NS_7 Then
                                                    DefectY = DefectTop - (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) - MultiFactorYOffset
                                                Else
                                                    DefectY = DefectTop - (SinglePlateStruct.EditPlate.DefectWidth * (DefectChannel + 1)) - MultiFactorYOffset
                                                End If

                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Y = DefectY
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Width = SinglePlateStruct.EditPlate.DefectLength
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Height = SinglePlateStruct.EditPlate.DefectWidth
                                            Next
                                        End If
                                End Select

                        End Select
                    ' On vertical plates the scan runs along Y and the channels run across X. So
                    ' the roles of X and Y swap relative to the horizontal cases, and the width
                    ' offset is applied to X.
                    Case "V"
                        ' On a vertical plate the datum's left or right letter has no effect. Only
                        ' B or T, together with Raster parity, decides which plate end the
                        ' distance starts from and which track edge the channels count from.
                        Select Case DatumDirection
                            Case "BR"
                                Select Case ScanningMehtodUsed
                                    Case "Fixed"
                                        For Defect = 0 To DefectCount - 1
                                            ' Vertical plates take Distance as stored, with no 7.5
                                            ' shift, so the same distance lands 7.5 × Scale closer
                                            ' to the datum edge than it would on a horizontal
                                            ' plate.
                                            DefectDistance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Distance
                                            DefectChannel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Channel
                                            ' Here DefectX is a length along Y. Example: Distance
                                            ' 20 at Scale 2 gives 40, measured from the plate's
                                            ' Bottom in this branch.
                                            DefectX = DefectDistance * SinglePlateStruct.EditPlate.Scale
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Loss
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Channel = DefectChannel
                                            If CommonAtt.MachineUsed = MachineType.NS_7 Then
                                                ' Channels count from the track's left edge. NS_7
                                                ' uses channel - 1, the others use channel. Example:
                                                ' Left 100, DefectWidth 5, channel 3 give 110 for
                                                ' NS_7 and 115 otherwise, then 105 after adding an
                                                ' offset of -10.
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectLeft + (SinglePlateStruct.EditPlate.DefectWidth * (DefectChannel - 1)) + MultiFactorYOffset
                                            Else
                                                ' Example for a model other than NS_7: Left 100,
                                                ' DefectWidth 5, channel 0 and no offset give X 100,
                                                ' so channel 0 fills the first column inside the
                                                ' track. NS_7 channel 0 gives 95, one column to the
                                                ' left of the track.
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectLeft + (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) + MultiFactorYOffset
                                            End If
                                            ' DefectTop holds the plate's Bottom here, so the
                                            ' rectangle's lower edge lands at Bottom - DefectX.
                                            ' Example: Bottom 600, DefectX 40 and DefectLength 8
                                            ' give Y 552, spanning 552 to 560.
                                            DefectY = DefectTop - DefectX - SinglePlateStruct.EditPlate.DefectLength + MultiFactorXOffset

                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Y = DefectY
                                            ' Width and Height are swapped against the horizontal
                                            ' cases, so the defect length runs along the scan
                                            ' direction on Y.
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Width = SinglePlateStruct.EditPlate.DefectWidth
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Height = SinglePlateStruct.EditPlate.DefectLength

                                        Next

                                    Case "Raster"
                                        ' Odd Raster tracks on a vertical bottom-right plate count
                                        ' channels back from the track's right edge and distance
                                        ' downward from the plate's Top.
                                        If System.Math.IEEERemainder(Convert.ToDouble(Track), 2) Then
                                            For Defect = 0 To DefectCount - 1
                                                DefectDistance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Distance
                                                DefectChannel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Channel
                                                DefectX = DefectDistance * SinglePlateStruct.EditPlate.Scale
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Loss
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Channel = DefectChannel
                                                ' Whether the offset is added or subtracted, it
                                                ' pulls the rectangle toward the edge its channels
                                                ' count from. Here -10 moves a right-edge X 10 to
                                                ' the right, and in the even branch it moves a
                                                ' left-edge X 10 to the left.
                                                If CommonAtt.MachineUsed = MachineType.NS_7 Then
                                                    ' Example: Right 200, DefectWidth 5, channel 3 give
                                                    ' 185 for NS_7 and 180 otherwise. Subtracting an
                                                    ' offset of -10 moves the latter to 190.
                                                    SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectRight - (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) - MultiFactorYOffset
                                                Else
                                                    SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectRight - (SinglePlateStruct.EditPlate.DefectWidth * (DefectChannel + 1)) - MultiFactorYOffset
                                                End If
                                                ' DefectBottom holds the plate's Top here, so the
                                                ' rectangle's upper edge sits at Top + DefectX.
                                                ' Example: Top 50 and DefectX 40 give 90.
                                                DefectY = DefectBottom + DefectX - MultiFactorXOffset

                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Y = DefectY
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Width = SinglePlateStruct.EditPlate.DefectWidth
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Height = SinglePlateStruct.EditPlate.DefectLength
                                            Next

                                        Else
                                            ' Even and odd tracks count distance from opposite
                                            ' plate ends. Example: Distance 20 at Scale 2 with
                                            ' DefectLength 8 on a plate with Top 50 and Bottom 600
                                            ' places the rectangle at Y 90 on track 1 and at Y 552
                                            ' on track 2.
                                            For Defect = 0 To DefectCount - 1
                                                DefectDistance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Distance
                                                DefectChannel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Channel
                                                DefectX = DefectDistance * SinglePlateStruct.EditPlate.Scale
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Loss
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Channel = DefectChannel
                                                ' In this branch NS_7 uses channel - 1 and the other
                                                ' models use channel, from the left edge.
                                                If CommonAtt.MachineUsed = MachineType.NS_7 Then
                                                    SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectLeft + (SinglePlateStruct.EditPlate.DefectWidth * (DefectChannel - 1)) + MultiFactorYOffset
                                                Else
                                                    SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectLeft + (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) + MultiFactorYOffset
                                                End If
                                                ' This is the bottom-right Fixed Y formula, so the
                                                ' rectangle's lower edge sits DefectX short of the
                                                ' plate's Bottom.
                                                DefectY = DefectTop - DefectX - SinglePlateStruct.EditPlate.DefectLength + MultiFactorXOffset
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Y = DefectY
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Width = SinglePlateStruct.EditPlate.DefectWidth
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Height = SinglePlateStruct.EditPlate.DefectLength
                                            Next
                                        End If
                                End Select

                            ' The bottom-left datum on a vertical plate uses the same placement as
                            ' bottom-right: Fixed and even Raster tracks from the left edge and
                            ' plate bottom, odd Raster tracks from the right edge and plate top.
                            Case "BL"
                                ' Each bottom-left branch repeats its bottom-right counterpart
                                ' line for line. Editing one set without the other makes the two
                                ' corners place defects differently.
                                Select Case ScanningMehtodUsed
                                    Case "Fixed"
                                        For Defect = 0 To DefectCount - 1

                                            ' If Distance holds 12.6, storing it in the Int32
                                            ' DefectDistance gives 13, whereas a horizontal plate
                                            ' would first add 7.5 and get 20.
                                            DefectDistance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Distance
                                            DefectChannel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Channel
                                            DefectX = DefectDistance * SinglePlateStruct.EditPlate.Scale
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Loss
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Channel = DefectChannel
                                            If CommonAtt.MachineUsed = MachineType.NS_7 Then
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectLeft + (SinglePlateStruct.EditPlate.DefectWidth * (DefectChannel - 1)) + MultiFactorYOffset
                                            Else
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectLeft + (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) + MultiFactorYOffset
                                            End If
                                            DefectY = DefectTop - DefectX - SinglePlateStruct.EditPlate.DefectLength + MultiFactorXOffset

                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Y = DefectY
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Width = SinglePlateStruct.EditPlate.DefectWidth
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Height = SinglePlateStruct.EditPlate.DefectLength

                                        Next
                                    Case "Raster"
                                        If System.Math.IEEERemainder(Convert.ToDouble(Track), 2) Then
                                            For Defect = 0 To DefectCount - 1
                                                DefectDistance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Distance
                                                DefectChannel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Channel
                                                DefectX = DefectDistance * SinglePlateStruct.EditPlate.Scale
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Loss
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Channel = DefectChannel
                                                If CommonAtt.MachineUsed = MachineType.NS_7 Then
                                                    ' Example: NS_7 channel 0 with Right 200 and
                                                    ' DefectWidth 5 gives X 200, so the rectangle spans
                                                    ' 200 to 205, outside the track's Right edge.
                                                    ' Another model's channel 0 gives 195, inside it.
                                                    SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectRight - (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) - MultiFactorYOffset
                                                Else
                                                    SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectRight - (SinglePlateStruct.EditPlate.DefectWidth * (DefectChannel + 1)) - MultiFactorYOffset
                                                End If
                                                ' Example: plate Top 50, Scale 2 and Distance 5 give
                                                ' Y 60. On odd tracks the distance marks the
                                                ' rectangle's upper edge.
                                                DefectY = DefectBottom + DefectX - MultiFactorXOffset

                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Y = DefectY
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Width = SinglePlateStruct.EditPlate.DefectWidth
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Height = SinglePlateStruct.EditPlate.DefectLength
                                            Next

                                        Else
                                            For Defect = 0 To DefectCount - 1
                                                DefectDistance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Distance
                                                DefectChannel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Channel
                                                DefectX = DefectDistance * SinglePlateStruct.EditPlate.Scale
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Loss
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Channel = DefectChannel
                                                If CommonAtt.MachineUsed = MachineType.NS_7 Then
                                                    SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectLeft + (SinglePlateStruct.EditPlate.DefectWidth * (DefectChannel - 1)) + MultiFactorYOffset
                                                Else
                                                    SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectLeft + (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) + MultiFactorYOffset
                                                End If
                                                DefectY = DefectTop - DefectX - SinglePlateStruct.EditPlate.DefectLength + MultiFactorXOffset

                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Y = DefectY
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Width = SinglePlateStruct.EditPlate.DefectWidth
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Height = SinglePlateStruct.EditPlate.DefectLength
                                            Next
                                        End If

                                End Select


                            ' The top-left datum on a vertical plate starts from the opposite
                            ' corner. Fixed and even Raster tracks count channels from the right
                            ' edge and distance from the plate's Top.
                            Case "TL"
                                ' Top-left is the bottom-left layout with Raster parity swapped.
                                ' Its Fixed tracks match odd bottom-left Raster tracks, and its
                                ' odd Raster tracks match bottom-left Fixed ones.
                                Select Case ScanningMehtodUsed
                                    Case "Fixed"
                                        For Defect = 0 To DefectCount - 1
                                            DefectDistance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Distance
                                            DefectChannel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Channel
                                            DefectX = DefectDistance * SinglePlateStruct.EditPlate.Scale
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Loss
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Channel = DefectChannel
                                            If CommonAtt.MachineUsed = MachineType.NS_7 Then
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectRight - (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) - MultiFactorYOffset
                                            Else
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectRight - (SinglePlateStruct.EditPlate.DefectWidth * (DefectChannel + 1)) - MultiFactorYOffset
                                            End If
                                            ' Example: plate Top 50, Scale 2 and Distance 30 give
                                            ' DefectX 60 and Y 110. Larger distances move the
                                            ' rectangle toward larger Y, away from the plate's
                                            ' Top.
                                            DefectY = DefectBottom + DefectX - MultiFactorXOffset

                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Y = DefectY
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Width = SinglePlateStruct.EditPlate.DefectWidth
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Height = SinglePlateStruct.EditPlate.DefectLength
                                        Next

                                    Case "Raster"
                                        ' Odd top-left Raster tracks mirror to the left edge and
                                        ' the plate's Bottom.
                                        If System.Math.IEEERemainder(Convert.ToDouble(Track), 2) Then
                                            For Defect = 0 To DefectCount - 1
                                                DefectDistance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Distance
                                                DefectChannel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Channel
                                                DefectX = DefectDistance * SinglePlateStruct.EditPlate.Scale
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Loss
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Channel = DefectChannel
                                                If CommonAtt.MachineUsed = MachineType.NS_7 Then
                                                    SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectLeft + (SinglePlateStruct.EditPlate.DefectWidth * (DefectChannel - 1)) + MultiFactorYOffset
                                                Else
                                                    SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectLeft + (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) + MultiFactorYOffset
                                                End If
                                                ' Example: plate Bottom 600, Scale 2, Distance 30
                                                ' and DefectLength 8 give Y 532, so the rectangle
                                                ' spans 532 to 540.
                                                DefectY = DefectTop - DefectX - SinglePlateStruct.EditPlate.DefectLength + MultiFactorXOffset

                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Y = DefectY
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Width = SinglePlateStruct.EditPlate.DefectWidth
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Height = SinglePlateStruct.EditPlate.DefectLength
                                            Next

                                        Else
                                            For Defect = 0 To DefectCount - 1
                                                DefectDistance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Distance
                                                DefectChannel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Channel
                                                DefectX = DefectDistance * SinglePlateStruct.EditPlate.Scale
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Loss
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Channel = DefectChannel
                                                If CommonAtt.MachineUsed = MachineType.NS_7 Then
                                                    SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectRight - (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) - MultiFactorYOffset
                                                Else
                                                    SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectRight - (SinglePlateStruct.EditPlate.DefectWidth * (DefectChannel + 1)) - MultiFactorYOffset
                                                End If
                                                DefectY = DefectBottom + DefectX - MultiFactorXOffset

                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Y = DefectY
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Width = SinglePlateStruct.EditPlate.DefectWidth
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Height = SinglePlateStruct.EditPlate.DefectLength
                                            Next
                                        End If
                                End Select

                            ' The top-right datum on a vertical plate matches top-left: Fixed and
                            ' even Raster tracks start from the right edge and plate Top, odd
                            ' Raster tracks from the left edge and plate Bottom.
                            Case "TR"
                                ' Each top-right branch repeats the matching top-left one line for
                                ' line, so NS_7's channel step and the offset signs are the same
                                ' for the two corners.
                                Select Case ScanningMehtodUsed
                                    Case "Fixed"
                                        For Defect = 0 To DefectCount - 1
                                            DefectDistance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Distance
                                            DefectChannel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Channel
                                            DefectX = DefectDistance * SinglePlateStruct.EditPlate.Scale
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Loss
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Channel = DefectChannel
                                            If CommonAtt.MachineUsed = MachineType.NS_7 Then
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectRight - (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) - MultiFactorYOffset
                                            Else
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectRight - (SinglePlateStruct.EditPlate.DefectWidth * (DefectChannel + 1)) - MultiFactorYOffset
                                            End If
                                            ' Example for a model other than NS_7: track Right
                                            ' 200, DefectWidth 5, channel 1 and an offset of -10
                                            ' give X 200 - 10 + 10 = 200. With plate Top 50 and
                                            ' DefectX 60, Y is 110.
                                            DefectY = DefectBottom + DefectX - MultiFactorXOffset

                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Y = DefectY
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Width = SinglePlateStruct.EditPlate.DefectWidth
                                            SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Height = SinglePlateStruct.EditPlate.DefectLength
                                        Next

                                    Case "Raster"
                                        ' Odd top-right Raster tracks use the left-edge,
                                        ' plate-bottom placement.
                                        If System.Math.IEEERemainder(Convert.ToDouble(Track), 2) Then
                                            For Defect = 0 To DefectCount - 1
                                                DefectDistance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Distance
                                                DefectChannel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Channel
                                                DefectX = DefectDistance * SinglePlateStruct.EditPlate.Scale
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Loss
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Channel = DefectChannel
                                                If CommonAtt.MachineUsed = MachineType.NS_7 Then
                                                    SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectLeft + (SinglePlateStruct.EditPlate.DefectWidth * (DefectChannel - 1)) + MultiFactorYOffset
                                                Else
                                                    SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectLeft + (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) + MultiFactorYOffset
                                                End If
                                                DefectY = DefectTop - DefectX - SinglePlateStruct.EditPlate.DefectLength + MultiFactorXOffset

                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Y = DefectY
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Width = SinglePlateStruct.EditPlate.DefectWidth
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Height = SinglePlateStruct.EditPlate.DefectLength
                                            Next

                                        Else
                                            ' Even top-right Raster tracks repeat the Fixed
                                            ' placement from the right edge and plate Top.
                                            For Defect = 0 To DefectCount - 1
                                                DefectDistance = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Distance
                                                DefectChannel = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Channel
                                                DefectX = DefectDistance * SinglePlateStruct.EditPlate.Scale
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(Track).DefectArr(Defect).Loss
                                                DefectX = DefectDistance * SinglePlateStruct.EditPlate.Scale
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Channel = DefectChannel
                                                If CommonAtt.MachineUsed = MachineType.NS_7 Then
                                                    SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectRight - (SinglePlateStruct.EditPlate.DefectWidth * DefectChannel) - MultiFactorYOffset
                                                Else
                                                    SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.X = DefectRight - (SinglePlateStruct.EditPlate.DefectWidth * (DefectChannel + 1)) - MultiFactorYOffset
                                                End If
                                                DefectY = DefectBottom + DefectX - MultiFactorXOffset

                                                ' Example: plate Top 50, Scale 2 and Distance 30
                                                ' give Y 110, the same position that top-right Fixed
                                                ' and top-left Fixed give for that record.
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Y = DefectY
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Width = SinglePlateStruct.EditPlate.DefectWidth
                                                SinglePlateStruct.EditPlate.Track(Track).Defects(Defect).Rect.Height = SinglePlateStruct.EditPlate.DefectLength
                                            Next
                                        End If
                                End Select

                        End Select

                End Select
            End If

        Next Track
        ' GC.Collect forces a full garbage collection at the end of every call, after all tracks,
        ' whether or not any defects were placed. It blocks the calling thread while it runs.
        GC.Collect()
    End Sub


End Class
