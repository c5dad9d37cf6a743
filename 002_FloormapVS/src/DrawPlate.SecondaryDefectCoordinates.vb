' Converts the recorded defects of one secondary-tank plate into drawing rectangles, reading
' positions from TankData.SecTank and writing results into SinglePlateStruct.PlateCoor, neither of
' which is passed in. For each track it takes the defect count and resizes that track's Defects
' array. It then settles which plate or track edges act as references and runs at most one of 24
' near-identical loops. The loop is picked by orientation, datum, scan method and, for raster
' scans, whether the track index is odd. Every loop copies Loss and Channel through unchanged and
' derives only the rectangle, so each Defects(J) it writes describes DefectArr(J). Scale,
' DefectLength, DefectWidth and PlateDimens are only read here, so the caller must set them before
' calling.
Option Explicit On

Imports System
Imports System.Convert
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Windows.Forms


Imports Newtonsoft.Json


Partial Public Class DrawPlate
    Inherits FillGraphicData
    ''' <summary>
    ''' Fills SinglePlateStruct.PlateCoor.Track(I).Defects with one rectangle per recorded defect of
    ''' secondary-tank plate (Row, Plate), both given 1-based. Each track's own Rect must already be
    ''' set, because every position is an offset from its edges. Along the scan, a defect sits
    ''' Distance times PlateCoor.Scale from an edge chosen by datum, orientation and track parity.
    ''' Across the scan, Channel picks a DefectWidth-wide band inside the track. Orientation "H"
    ''' makes the rectangle DefectLength wide and DefectWidth high; "V" swaps the two. Orientation,
    ''' datum or method values other than those tested below match no branch.
    ''' </summary>
    Private Sub SecondaryFillDefectCoordinates(ByVal Row As Integer, ByVal Plate As Integer, ByVal NoOfTRacks As Integer)
        ' Row and Plate are passed ByVal, so turning them into 0-based indexes here leaves the
        ' caller's numbers untouched. Row 1 and Plate 3 become indexes 0 and 2, and those are the
        ' indexes used in every TankData.SecTank lookup below.
        Row -= 1
        Plate -= 1
        ' JCount holds the scaled along-scan offset in drawing units. It is a Double, so a
        ' fractional Scale keeps its fraction in the product until the coordinate is formed.
        Dim JCount As Double
        Dim ArrLength As Integer
        ' Because NewDist is an Integer, placement along the scan moves in whole recorded units.
        ' At Scale 0.5, two defects can only differ in position by multiples of 0.5 drawing units.
        Dim NewDist As Integer
        ' HTrackDefectWidth is declared outside the track loop but is reassigned for every H or V
        ' track before any branch reads it. No thickness carries over from one track to the next
        ' in the branches that use it.
        Dim HTrackDefectWidth As Double
        ' PlateOrientation is read once for the whole plate and is not upper-cased here, so it
        ' reaches the "H" and "V" tests exactly as stored.
        Dim PlateOrientation As String = TankData.SecTank.Row(Row).Plates(Plate).PlateOrientation
        ' The datum is turned into text and upper-cased so that the tests below against "BR",
        ' "BL", "TL" and "TR" match whatever letter case the stored value used.
        Dim TankDatum As String = TankData.SecTank.Row(Row).Plates(Plate).TankDatum.ToString()
        TankDatum = TankDatum.ToUpper()
        Dim ScanMethod As String = TankData.SecTank.Row(Row).Plates(Plate).ScanMethod.ToString()
        ScanMethod.ToUpper()
        Dim DefectChannel As Integer
        ' DefectX0 is assigned only here and stays 0. Each "+ DefectX0" or "- DefectX0" term in
        ' the placements below therefore leaves the coordinate unchanged, and the formulas can be
        ' read without it.
        Dim DefectX0 As Double = 0
        ' The loop is inclusive, so it handles NoOfTRacks + 1 tracks, indexes 0 through
        ' NoOfTRacks. PlateCoor.Track must hold that many entries or the ReDim below throws.
        For I As Integer = 0 To NoOfTRacks
            ' The Try covers only the length read. A later failure in the same iteration, such as
            ' PlateCoor.Track having no entry at I, is not caught here and ends the whole call.
            Try
                ' Any failure reading the count, such as a missing track or a DefectArr that is
                ' Nothing, is treated as a track with no defects.
                ArrLength = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr.Length
            Catch ex As Exception
                ' Because the catch accepts any exception, a failed DefectArr lookup on one track
                ' does not stop the remaining tracks from being processed.
                ArrLength = 0
            End Try
            ' With ArrLength 0 this redims to upper bound -1, an empty array, so the inner loop
            ' runs zero times. Preserve keeps earlier values at indexes that survive, so a track
            ' whose combination matches no branch keeps whatever rectangles it held before.
            ReDim Preserve SinglePlateStruct.PlateCoor.Track(I).Defects(ArrLength - 1)
            ' These are Integer copies, so the reassignments below change only the locals and
            ' never the track's stored Rect.
            Dim PlateBottom As Integer = SinglePlateStruct.PlateCoor.Track(I).Rect.Bottom
            Dim PlateRight As Integer = SinglePlateStruct.PlateCoor.Track(I).Rect.Right
            Dim PlateLeft As Integer = SinglePlateStruct.PlateCoor.Track(I).Rect.Left
            Dim PlateTop As Integer = SinglePlateStruct.PlateCoor.Track(I).Rect.Top
            ' Horizontal tracks take their left and right from the whole plate while keeping the
            ' track's own top and bottom. Vertical tracks take top and bottom from the plate
            ' instead. HTrackDefectWidth becomes the track's thickness across the scan direction.
            If (PlateOrientation = "H") Then
                ' For H plates, X is measured against the whole plate's side edges, so defects on
                ' every track share one horizontal reference. Example: a PlateDimens.Right of 600
                ' replaces a track right edge of 580 in every right-edge formula below.
                PlateRight = SinglePlateStruct.PlateCoor.PlateDimens.Right
                PlateLeft = SinglePlateStruct.PlateCoor.PlateDimens.Left
                ' Math.Abs keeps the thickness positive whichever edge holds the larger value.
                ' Example: Top 150 and Bottom 200 give 50, and so do Top 200 and Bottom 150.
                HTrackDefectWidth = Math.Abs(PlateTop - PlateBottom)
            ElseIf (PlateOrientation = "V") Then
                ' For V plates, the vertical reference becomes the whole plate's top and bottom.
                ' Channel placement still uses the track's own left and right.
                PlateBottom = SinglePlateStruct.PlateCoor.PlateDimens.Bottom
                PlateTop = SinglePlateStruct.PlateCoor.PlateDimens.Top
                HTrackDefectWidth = Math.Abs(PlateRight - PlateLeft)
            End If
            ' Twelve loops follow under H, three per datum: Fixed, odd-track Raster and even-track
            ' Raster. Each computes Loss, Channel, X, Y, Width and Height for index J from
            ' DefectArr(J); the loops differ only in their X and Y formulas.
            If (PlateOrientation = "H") Then
                ' Under H, datum BR places Fixed tracks from the plate's right edge, with channels
                ' rising from the track bottom. Its Raster branch alternates this with a
                ' left-edge, top-down layout.
                If (TankDatum = "BR") Then
                    ' Fixed applies one placement to every track index. Raster also looks at the
                    ' track's parity.
                    If (ScanMethod = "Fixed") Then
                        ' Each output index J matches input index J, so the drawn defects keep the
                        ' recorded order of DefectArr.
                        For J As Integer = 0 To ArrLength - 1 Step 1
                            ' The 7.5 is added before conversion, and CInt rounds halves to even.
                            ' A distance of 10 gives 17.5, which becomes 18, and 11 gives 18.5,
                            ' which also becomes 18. Only horizontal plates apply this offset; the
                            ' vertical branches use the recorded distance as it is.
                            NewDist = CInt(TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Distance + 7.5)
                            ' Channel decides only the cross-scan position. The along-scan
                            ' position comes from Distance alone.
                            DefectChannel = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Channel
                            ' Example: NewDist 18 at Scale 0.5 places the defect 9 drawing units
                            ' from the reference edge.
                            JCount = NewDist * SinglePlateStruct.PlateCoor.Scale
                            ' Loss is copied through unchanged and nothing in this method reads
                            ' it, so it has no effect on placement.
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Loss
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Channel = DefectChannel
                            ' Distance runs leftward from the plate's right edge.
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.X = PlateRight - JCount + DefectX0

                            ' Channel 1 occupies the band just above the track's bottom edge, and
                            ' higher channels stack upward. Example: PlateBottom 200, DefectWidth
                            ' 5 and Channel 3 give Y 185, a band from 185 to 190.
                            Dim Num1 As Double = Math.Round(PlateBottom - (SinglePlateStruct.PlateCoor.DefectWidth * DefectChannel))
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Y = Num1
                            ' Each channel band is exactly one DefectWidth tall and starts where
                            ' the next channel's band ends. Bands for adjacent channels therefore
                            ' touch without overlapping.
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                        Next J
                    ElseIf (ScanMethod = "Raster") Then
                        ' Math.IEEERemainder rounds the quotient to even. Odd track indexes
                        ' therefore give 1 or -1: I = 1 gives 1, but I = 3 gives 3 - 2*2 = -1.
                        ' Even indexes give 0. Testing <> 0 rather than = 1 is what catches every
                        ' odd track. Odd raster tracks are laid out from the opposite edges. Even
                        ' tracks (0, 2, …) repeat the Fixed placement.
                        If (CInt(Math.IEEERemainder(Convert.ToDouble(I), 2)) <> 0) Then
                            For J As Integer = 0 To ArrLength - 1 Step 1
                                ' The odd and even raster loops both add the 7.5 before rounding.
                                ' Switching parity changes only which edges are used, not the
                                ' scaled distance.
                                NewDist = CInt(TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Distance + 7.5)
                                DefectChannel = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Channel
                                JCount = NewDist * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Loss
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Channel = DefectChannel
                                ' Odd raster tracks measure distance rightward from the left edge
                                ' instead.
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.X = PlateLeft + JCount

                                ' PlateBottom minus the track thickness is the track's top, so
                                ' channels here are counted downward from the top edge. Example:
                                ' Top 150, DefectWidth 5 and Channel 1 give Y 155, one band below
                                ' the top.
                                Dim Num1 As Integer = CInt(PlateBottom - DefectX0 - HTrackDefectWidth + (SinglePlateStruct.PlateCoor.DefectWidth * DefectChannel))
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Y = Num1
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                            Next J
                        Else
                            ' Side by side, with Left 0, Right 600 and JCount 40, an odd track
                            ' starts its defect at X 40 while this even track starts it at X 560.
                            For J As Integer = 0 To ArrLength - 1 Step 1
                                NewDist = CInt(TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Distance + 7.5)
                                DefectChannel = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Channel
                                JCount = NewDist * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Loss
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Channel = DefectChannel
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.X = PlateRight - JCount + DefectX0

                                Dim Num1 As Integer = CInt(PlateBottom - (SinglePlateStruct.PlateCoor.DefectWidth * DefectChannel))
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Y = Num1
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                            Next J
                        End If
                    End If
                ElseIf (TankDatum = "BL") Then
                    ' Under H, datum BL reverses BR in both directions. Fixed tracks measure from
                    ' the left edge and stack channels down from the track top.
                    If (ScanMethod = "Fixed") Then
                        For J As Integer = 0 To ArrLength - 1 Step 1
                            NewDist = CInt(TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Distance + 7.5)
                            DefectChannel = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Channel
                            JCount = NewDist * SinglePlateStruct.PlateCoor.Scale
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Loss
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Channel = DefectChannel
                            ' Subtracting DefectLength makes the rectangle's right edge, not its
                            ' left, land at the scaled distance from the left edge. Example: Left
                            ' 0, JCount 40 and DefectLength 10 give X 30, spanning 30 to 40.
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.X = PlateLeft + JCount - SinglePlateStruct.PlateCoor.DefectLength - DefectX0

                            ' Example: Bottom 200 and HTrackDefectWidth 50 give a track top of
                            ' 150. DefectWidth 5 and Channel 2 then give Y 160.
                            Dim Num1 As Integer = CInt(PlateBottom - DefectX0 - HTrackDefectWidth + (SinglePlateStruct.PlateCoor.DefectWidth * DefectChannel))
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Y = Num1
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                        Next J
                    ElseIf (ScanMethod = "Raster") Then
                        ' BL pairs parity the opposite way to BR. Odd tracks take the right-edge,
                        ' bottom-up form, and even tracks the left-edge, top-down form.
                        If (CInt(Math.IEEERemainder(Convert.ToDouble(I), 2)) <> 0) Then
                            For J As Integer = 0 To ArrLength - 1 Step 1
                                NewDist = CInt(TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Distance + 7.5)
                                DefectChannel = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Channel
                                JCount = NewDist * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Loss
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Channel = DefectChannel
                                ' Odd BL raster tracks mirror to the right edge, with channels
                                ' stacked up from the bottom as in the BR Fixed case.
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.X = PlateRight - JCount + DefectX0


                                Dim Num1 As Integer = CInt(PlateBottom - (SinglePlateStruct.PlateCoor.DefectWidth * DefectChannel))
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Y = Num1
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                            Next J
                        Else
                            ' Even BL raster tracks match BL Fixed, including the DefectLength
                            ' subtraction, so the rectangle ends at the measured point. Example:
                            ' Left 0, JCount 40 and DefectLength 10 give X 30 here, while an odd
                            ' BR track with the same numbers starts at X 40.
                            For J As Integer = 0 To ArrLength - 1 Step 1
                                NewDist = CInt(TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Distance + 7.5)
                                DefectChannel = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Channel
                                JCount = NewDist * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Loss
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Channel = DefectChannel
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.X = PlateLeft + JCount - SinglePlateStruct.PlateCoor.DefectLength - DefectX0

                                Dim Num1 As Integer = CInt(PlateBottom - DefectX0 - HTrackDefectWidth + (SinglePlateStruct.PlateCoor.DefectWidth * DefectChannel))
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Y = Num1
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                            Next J
                        End If
                    End If

                ElseIf (TankDatum = "TL") Then
                    ' Under H, datum TL shares its X formula with BL Fixed, and its Y differs by
                    ' exactly one DefectWidth for every channel. A TL defect therefore has a Y one
                    ' band smaller than the same BL defect.
                    If (ScanMethod = "Fixed") Then
                        For J As Integer = 0 To ArrLength - 1 Step 1
                            NewDist = CInt(TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Distance + 7.5)
                            DefectChannel = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Channel
                            JCount = NewDist * SinglePlateStruct.PlateCoor.Scale
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Loss
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Channel = DefectChannel
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.X = PlateLeft + JCount - SinglePlateStruct.PlateCoor.DefectLength - DefectX0

                            ' Channel - 1 puts channel 1 flush against the track's top edge,
                            ' unlike the whole-Channel offsets in the BR and BL branches. Example:
                            ' Top 100, DefectWidth 5 and Channel 1 give Y 100.
                            Dim Num1 As Integer = CInt(PlateTop + (SinglePlateStruct.PlateCoor.DefectWidth * (DefectChannel - 1)))
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Y = Num1
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                        Next J
                    ElseIf (ScanMethod = "Raster") Then
                        ' TL pairs parity as BL does. Odd tracks take the BR Fixed placement, and
                        ' even tracks keep the TL Fixed placement.
                        If (CInt(Math.IEEERemainder(Convert.ToDouble(I), 2)) <> 0) Then
                            For J As Integer = 0 To ArrLength - 1 Step 1
                                NewDist = CInt(TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Distance + 7.5)
                                DefectChannel = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Channel
                                JCount = NewDist * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Loss
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Channel = DefectChannel
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.X = PlateRight - JCount + DefectX0

                                Dim Num1 As Integer = CInt(PlateBottom - (SinglePlateStruct.PlateCoor.DefectWidth * DefectChannel))
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Y = Num1
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                            Next J
                        Else
                            For J As Integer = 0 To ArrLength - 1 Step 1
                                NewDist = CInt(TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Distance + 7.5)
                                DefectChannel = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Channel
                                JCount = NewDist * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Loss
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Channel = DefectChannel
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.X = PlateLeft + JCount - SinglePlateStruct.PlateCoor.DefectLength - DefectX0

                                ' Even TL raster tracks repeat TL Fixed. Example: Top 150,
                                ' DefectWidth 5 and Channel 3 give Y 160, two bands below the top.
                                Dim Num1 As Integer = CInt(PlateTop + (SinglePlateStruct.PlateCoor.DefectWidth * (DefectChannel - 1)))
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Y = Num1
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                            Next J
                        End If
                    End If

                ElseIf (TankDatum = "TR") Then
                    ' Under H, datum TR uses the same X and Y formulas as BR Fixed. Horizontal BR
                    ' and TR plates scanned Fixed therefore draw identically.
                    If (ScanMethod = "Fixed") Then
                        For J As Integer = 0 To ArrLength - 1 Step 1
                            NewDist = CInt(TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Distance + 7.5)
                            DefectChannel = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Channel
                            JCount = NewDist * SinglePlateStruct.PlateCoor.Scale
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Loss
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Channel = DefectChannel
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.X = PlateRight - JCount + DefectX0

                            Dim Num1 As Integer = CInt(PlateBottom - (SinglePlateStruct.PlateCoor.DefectWidth * DefectChannel))
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Y = Num1
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                        Next J
                    ElseIf (ScanMethod = "Raster") Then
                        ' TR pairs parity as BR does. Odd tracks start their rectangles at the
                        ' measured point from the left edge, and even tracks measure from the
                        ' right edge as in TR Fixed.
                        If (CInt(Math.IEEERemainder(Convert.ToDouble(I), 2)) <> 0) Then
                            For J As Integer = 0 To ArrLength - 1 Step 1
                                NewDist = CInt(TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Distance + 7.5)
                                DefectChannel = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Channel
                                JCount = NewDist * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Loss
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Channel = DefectChannel
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.X = PlateLeft + JCount

                                ' For TR, odd raster tracks measure from the left edge and set
                                ' each channel (Channel - 1) * DefectWidth below the top, as TL does.
                                Dim Num1 As Integer = CInt(PlateTop + (SinglePlateStruct.PlateCoor.DefectWidth * (DefectChannel - 1)))
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Y = Num1
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                            Next J
                        Else
                            For J As Integer = 0 To ArrLength - 1 Step 1
                                NewDist = CInt(TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Distance + 7.5)
                                DefectChannel = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Channel
                                JCount = NewDist * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Loss
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Channel = DefectChannel
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.X = PlateRight - JCount + DefectX0


                                ' Example: Bottom 200, DefectWidth 5 and Channel 1 give Y 195, so
                                ' on even TR tracks channel 1 is the lowest band of the track.
                                Dim Num1 As Integer = CInt(PlateBottom - (SinglePlateStruct.PlateCoor.DefectWidth * DefectChannel))
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Y = Num1
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                            Next J
                        End If

                    End If
                End If
            ElseIf (PlateOrientation = "V") Then
                ' Twelve loops follow under V, again three per datum. Every one of them puts
                ' DefectWidth along X and DefectLength along Y.
                If (TankDatum = "BR") Then
                    ' Under V, datum BR places Fixed channels from the track's left edge and
                    ' measures distance upward from the plate bottom.
                    If (ScanMethod = "Fixed") Then
                        For J As Integer = 0 To ArrLength - 1 Step 1
                            ' No offset is added for vertical plates. Storing into the Integer
                            ' NewDist rounds any fractional distance, with halves going to the
                            ' even number.
                            NewDist = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Distance
                            DefectChannel = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Channel
                            ' Example: Distance 60 at Scale 0.5 gives JCount 30. The same distance
                            ' on an H plate would give NewDist 68 and JCount 34.
                            JCount = NewDist * SinglePlateStruct.PlateCoor.Scale
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Loss
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Channel = DefectChannel
                            ' Channels run across a vertical track starting at its left edge, with
                            ' channel 1 flush against it.
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.X = PlateLeft + SinglePlateStruct.PlateCoor.DefectWidth * (DefectChannel - 1)

                            ' The rectangle's bottom edge lands at the scaled distance above the
                            ' plate bottom. Example: Bottom 400, JCount 30 and DefectLength 10
                            ' give Y 360, spanning 360 to 370.
                            Dim Num1 As Integer = CInt(PlateBottom - JCount - SinglePlateStruct.PlateCoor.DefectLength + DefectX0)
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Y = Num1
                            ' Width and Height are swapped relative to the horizontal branches, so
                            ' a defect's length lies along the vertical scan.
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Width = SinglePlateStruct.PlateCoor.DefectWidth
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Height = SinglePlateStruct.PlateCoor.DefectLength
                        Next J
                    ElseIf (ScanMethod = "Raster") Then
                        ' Odd BR raster tracks flip both axes. Channels count in from the right
                        ' edge, and distance runs down from the plate top.
                        If (CInt(Math.IEEERemainder(Convert.ToDouble(I), 2)) <> 0) Then
                            For J As Integer = 0 To ArrLength - 1 Step 1
                                NewDist = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Distance
                                DefectChannel = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Channel
                                JCount = NewDist * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Loss
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Channel = DefectChannel
                                ' Odd raster tracks count channels from the right edge. Channel *
                                ' DefectWidth puts channel 1's right side flush with that edge.
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.X = PlateRight - SinglePlateStruct.PlateCoor.DefectWidth * DefectChannel

                                ' Measured down from the top, DefectLength is added, so the
                                ' rectangle starts one defect length past the scaled distance.
                                ' Example: Top 0, JCount 30 and DefectLength 10 give Y 40.
                                Dim Num1 As Integer = CInt(PlateTop + JCount - DefectX0 + SinglePlateStruct.PlateCoor.DefectLength)
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Y = Num1
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Width = SinglePlateStruct.PlateCoor.DefectWidth
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Height = SinglePlateStruct.PlateCoor.DefectLength
                            Next J
                        Else
                            For J As Integer = 0 To ArrLength - 1 Step 1
                                NewDist = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Distance
                                DefectChannel = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Channel
                                JCount = NewDist * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Loss
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Channel = DefectChannel
                                ' Even BR raster tracks repeat BR Fixed. Example: Left 100,
                                ' DefectWidth 5 and Channel 3 give X 110, the third band in from
                                ' the left.
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.X = PlateLeft + SinglePlateStruct.PlateCoor.DefectWidth * (DefectChannel - 1)

                                Dim Num1 As Integer = CInt(PlateBottom - JCount - SinglePlateStruct.PlateCoor.DefectLength + DefectX0)
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Y = Num1
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Width = SinglePlateStruct.PlateCoor.DefectWidth
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Height = SinglePlateStruct.PlateCoor.DefectLength
                            Next J
                        End If
                    End If

                ElseIf (TankDatum = "BL") Then
                    ' Under V, datum BL uses the same Fixed formulas as BR, so vertical BR and BL
                    ' plates scanned Fixed draw identically.
                    If (ScanMethod = "Fixed") Then
                        For J As Integer = 0 To ArrLength - 1 Step 1
                            NewDist = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Distance
                            DefectChannel = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Channel
                            JCount = NewDist * SinglePlateStruct.PlateCoor.Scale
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Loss
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Channel = DefectChannel
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.X = PlateLeft + SinglePlateStruct.PlateCoor.DefectWidth * (DefectChannel - 1)

                            Dim Num1 As Integer = CInt(PlateBottom - JCount - SinglePlateStruct.PlateCoor.DefectLength + DefectX0)
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Y = Num1
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Width = SinglePlateStruct.PlateCoor.DefectWidth
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Height = SinglePlateStruct.PlateCoor.DefectLength
                        Next J
                    ElseIf (ScanMethod = "Raster") Then
                        ' Odd BL raster tracks use the same right-edge channel form as odd BR
                        ' tracks, but their Y is DefectLength smaller for the same inputs.
                        ' Example: Top 0, JCount 30 and DefectLength 10 give Y 40 on a BR odd
                        ' track and Y 30 here.
                        If (CInt(Math.IEEERemainder(Convert.ToDouble(I), 2)) <> 0) Then
                            For J As Integer = 0 To ArrLength - 1 Step 1
                                NewDist = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Distance
                                DefectChannel = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Channel
                                JCount = NewDist * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Loss
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Channel = DefectChannel
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.X = PlateRight - SinglePlateStruct.PlateCoor.DefectWidth * DefectChannel

                                ' No DefectLength is added here, so the rectangle's top edge sits
                                ' exactly at the scaled distance from the plate top.
                                Dim Num1 As Integer = CInt(PlateTop + JCount - DefectX0)
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Y = Num1
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Width = SinglePlateStruct.PlateCoor.DefectWidth
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Height = SinglePlateStruct.PlateCoor.DefectLength
                            Next J
                        Else
                            For J As Integer = 0 To ArrLength - 1 Step 1
                                NewDist = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Distance
                                DefectChannel = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Channel
                                JCount = NewDist * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Loss
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Channel = DefectChannel
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.X = PlateLeft + SinglePlateStruct.PlateCoor.DefectWidth * (DefectChannel - 1)

                                Dim Num1 As Integer = CInt(PlateBottom - JCount - SinglePlateStruct.PlateCoor.DefectLength + DefectX0)
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Y = Num1
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Width = SinglePlateStruct.PlateCoor.DefectWidth
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Height = SinglePlateStruct.PlateCoor.DefectLength
                            Next J
                        End If
                    End If

                ElseIf (TankDatum = "TL") Then
                    ' Under V, datum TL measures Fixed distances down from the plate top, so the
                    ' same Distance lands at the opposite end of the plate from a BR defect.
                    If (ScanMethod = "Fixed") Then
                        For J As Integer = 0 To ArrLength - 1 Step 1
                            NewDist = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Distance
                            DefectChannel = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Channel
                            JCount = NewDist * SinglePlateStruct.PlateCoor.Scale
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Loss
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Channel = DefectChannel
                            ' For vertical TL and TR, the Fixed placement counts channels from the
                            ' right edge and distance down from the top. Their odd raster tracks
                            ' switch to the left-edge, bottom-up form used by BR Fixed.
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.X = PlateRight - SinglePlateStruct.PlateCoor.DefectWidth * DefectChannel

                            ' Example: Top 50, JCount 20 and DefectLength 10 give Y 80, so the
                            ' rectangle spans 80 to 90.
                            Dim Num1 As Integer = CInt(PlateTop + JCount - DefectX0 + SinglePlateStruct.PlateCoor.DefectLength)
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Y = Num1
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Width = SinglePlateStruct.PlateCoor.DefectWidth
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Height = SinglePlateStruct.PlateCoor.DefectLength
                        Next J
                    ElseIf (ScanMethod = "Raster") Then
                        ' Under V, TL pairs parity the reverse way to BR and BL. Odd tracks take
                        ' the left-edge, bottom-up form, and even tracks the right-edge, top-down
                        ' form.
                        If (CInt(Math.IEEERemainder(Convert.ToDouble(I), 2)) <> 0) Then
                            For J As Integer = 0 To ArrLength - 1 Step 1
                                NewDist = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Distance
                                DefectChannel = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Channel
                                JCount = NewDist * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Loss
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Channel = DefectChannel
                                ' This is the same left-edge, bottom-up placement as vertical BR
                                ' Fixed.
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.X = PlateLeft + SinglePlateStruct.PlateCoor.DefectWidth * (DefectChannel - 1)

                                Dim Num1 As Integer = CInt(PlateBottom - JCount - SinglePlateStruct.PlateCoor.DefectLength + DefectX0)
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Y = Num1
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Width = SinglePlateStruct.PlateCoor.DefectWidth
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Height = SinglePlateStruct.PlateCoor.DefectLength
                            Next J
                        Else
                            For J As Integer = 0 To ArrLength - 1 Step 1
                                NewDist = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Distance
                                DefectChannel = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Channel
                                JCount = NewDist * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Loss
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Channel = DefectChannel
                                ' Example: Right 300, DefectWidth 5 and Channel 2 give X 290, the
                                ' second band in from the right edge.
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.X = PlateRight - SinglePlateStruct.PlateCoor.DefectWidth * DefectChannel

                                Dim Num1 As Integer = CInt(PlateTop + JCount - DefectX0 + SinglePlateStruct.PlateCoor.DefectLength)
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Y = Num1
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Width = SinglePlateStruct.PlateCoor.DefectWidth
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Height = SinglePlateStruct.PlateCoor.DefectLength
                            Next J
                        End If
                    End If

                ElseIf (TankDatum = "TR") Then
                    ' Under V, datum TR uses the same formulas as TL in all three loops, so
                    ' vertical TL and TR plates draw identically for every scan method and parity.
                    If (ScanMethod = "Fixed") Then
                        For J As Integer = 0 To ArrLength - 1 Step 1
                            NewDist = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Distance
                            DefectChannel = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Channel
                            JCount = NewDist * SinglePlateStruct.PlateCoor.Scale
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Loss
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Channel = DefectChannel
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.X = PlateRight - SinglePlateStruct.PlateCoor.DefectWidth * DefectChannel

                            Dim Num1 As Integer = CInt(PlateTop + JCount - DefectX0 + SinglePlateStruct.PlateCoor.DefectLength)
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Y = Num1
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Width = SinglePlateStruct.PlateCoor.DefectWidth
                            SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Height = SinglePlateStruct.PlateCoor.DefectLength
                        Next J
                    ElseIf (ScanMethod = "Raster") Then
                        If (CInt(Math.IEEERemainder(Convert.ToDouble(I), 2)) <> 0) Then
                            For J As Integer = 0 To ArrLength - 1 Step 1
                                NewDist = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Distance
                                DefectChannel = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Channel
                                JCount = NewDist * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Loss
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Channel = DefectChannel
                                ' This is the same left-edge, bottom-up placement as vertical BR
                                ' Fixed.
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.X = PlateLeft + SinglePlateStruct.PlateCoor.DefectWidth * (DefectChannel - 1)

                                Dim Num1 As Integer = CInt(PlateBottom - JCount - SinglePlateStruct.PlateCoor.DefectLength + DefectX0)
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Y = Num1
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Width = SinglePlateStruct.PlateCoor.DefectWidth
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Height = SinglePlateStruct.PlateCoor.DefectLength
                            Next J
                        Else
                            For J As Integer = 0 To ArrLength - 1 Step 1
                                NewDist = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Distance
                                DefectChannel = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Channel
                                JCount = NewDist * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(I).DefectArr(J).Loss
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Channel = DefectChannel
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.X = PlateRight - SinglePlateStruct.PlateCoor.DefectWidth * DefectChannel

                                ' Example: Distance 80 at Scale 0.25 gives JCount 20. With Top 50
                                ' and DefectLength 10, that makes Y 80.
                                Dim Num1 As Integer = CInt(PlateTop + JCount - DefectX0 + SinglePlateStruct.PlateCoor.DefectLength)
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Y = Num1
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Width = SinglePlateStruct.PlateCoor.DefectWidth
                                SinglePlateStruct.PlateCoor.Track(I).Defects(J).Rect.Height = SinglePlateStruct.PlateCoor.DefectLength
                            Next J
                        End If

                    End If
                End If
            End If
        Next I
        ' This forces a full, blocking garbage collection on every call. It has no effect on the
        ' rectangles computed above.
        GC.Collect()
    End Sub
End Class
