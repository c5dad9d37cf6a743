' Turns the stored inspection data for one plate's transverse tracks into drawing rectangles held
' in SinglePlateStruct. PrimaryFillTransDefects sizes PlateCoor.Trans from TankData.Tank. It
' places each track and its Nots spans by the plate's reference corner and the track's scan
' direction, then calls PrimaryTransDefects for that track. PrimaryTransDefects reads the matching
' defect list from TankData.SecTank and writes one rectangle per defect into
' PriPlate.Trans(Trans).Defects, using PriPlate's own bounds and scale. Both scales, PriPlate's
' bounds, the defect size and PriPlate's Trans array must be set before the fill runs.
Partial Public Class DrawPlate
    Inherits FillGraphicData

#Region "Fill primary data"
    ''' <summary>
    ''' Fills PriPlate.Trans(Trans).Defects with one entry per defect of the given track, copying
    ''' Loss and Channel and building a DefectWidth by DefectLength rectangle. LeftSide picks which
    ''' plate edge the channels count from; ToTop picks whether Distance is measured up from Bottom
    ''' or down from Top. Row and Plate are 1-based and Trans is 0-based. PriPlate.Trans must
    ''' already hold an element at index Trans, since only its Defects array is replaced here.
    ''' </summary>
    Private Sub PrimaryTransDefects(LeftSide As Boolean, ToTop As Boolean, Row As Integer, Plate As Integer, Trans As Integer)
        ' The defect list is read from TankData.SecTank, while the caller sizes tracks from
        ' TankData.Tank, so Row, Plate and Trans must be in range in both.
        Dim NumOfDefectData As Integer = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr.Length
        ' An upper bound of NumOfDefectData - 1 makes an array of exactly NumOfDefectData entries.
        ' With no defects the bound is -1, which gives an empty array, and every loop below is
        ' skipped; any earlier defects for this track are discarded.
        SinglePlateStruct.PriPlate.Trans(Trans).Defects = New SinglePlateStruct.Defect(NumOfDefectData - 1) {}

        ' These bounds come from PriPlate.PlateDimens, not from the plate edges the caller
        ' receives, and are read once before the loops.
        Dim Bottom As Integer = SinglePlateStruct.PriPlate.PlateDimens.Bottom
        Dim Left As Integer = SinglePlateStruct.PriPlate.PlateDimens.Left
        Dim Top As Integer = SinglePlateStruct.PriPlate.PlateDimens.Top
        Dim Right As Integer = SinglePlateStruct.PriPlate.PlateDimens.Right

        ' The four branches differ only in their X and Y formulas; Loss, Channel, Width and Height
        ' are set the same way in each.
        If LeftSide = True Then
            If ToTop = True Then
                For Defect As Integer = 0 To NumOfDefectData - 1
                    Dim Dis As Integer = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(Defect).Distance
                    Dim Channel As Integer = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(Defect).Channel
                    Dim Loss As Integer = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(Defect).Loss
                    ' Distance is converted to drawing units with PriPlate.Scale, e.g. Distance 40
                    ' at Scale 2.5 gives DisP 100.
                    Dim DisP As Double = Dis * SinglePlateStruct.PriPlate.Scale

                    SinglePlateStruct.PriPlate.Trans(Trans).Defects(Defect).Loss = Loss
                    SinglePlateStruct.PriPlate.Trans(Trans).Defects(Defect).Channel = Channel

                    ' Left-side channels count from the left edge: channel 1 gives X = Left, and
                    ' each higher channel steps one DefectWidth to the right, so Left 100,
                    ' DefectWidth 8, Channel 3 gives X 116.
                    SinglePlateStruct.PriPlate.Trans(Trans).Defects(Defect).Rect.X = (Left + SinglePlateStruct.PriPlate.DefectWidth * (Channel - 1))
                    ' Distance runs upward from Bottom, and DefectLength is subtracted so the
                    ' rectangle's lower edge, not its top, sits at Bottom - DisP. Bottom 500, DisP
                    ' 100 and DefectLength 10 give Y 390. The Double result is rounded to a whole
                    ' number (halves to even) when stored in this Integer local.
                    Dim Y As Integer = (Bottom - DisP - SinglePlateStruct.PriPlate.DefectLength)
                    SinglePlateStruct.PriPlate.Trans(Trans).Defects(Defect).Rect.Y = Y
                    SinglePlateStruct.PriPlate.Trans(Trans).Defects(Defect).Rect.Width = SinglePlateStruct.PriPlate.DefectWidth
                    SinglePlateStruct.PriPlate.Trans(Trans).Defects(Defect).Rect.Height = SinglePlateStruct.PriPlate.DefectLength
                Next
            Else
                For Defect As Integer = 0 To NumOfDefectData - 1
                    Dim Dis As Integer = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(Defect).Distance
                    Dim Channel As Integer = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(Defect).Channel
                    Dim Loss As Integer = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(Defect).Loss
                    Dim DisP As Double = Dis * SinglePlateStruct.PriPlate.Scale

                    SinglePlateStruct.PriPlate.Trans(Trans).Defects(Defect).Loss = Loss
                    SinglePlateStruct.PriPlate.Trans(Trans).Defects(Defect).Channel = Channel

                    SinglePlateStruct.PriPlate.Trans(Trans).Defects(Defect).Rect.X = (Left + SinglePlateStruct.PriPlate.DefectWidth * (Channel - 1))
                    ' Distance runs downward from Top and the rectangle hangs below that point, so
                    ' Top 50 and DisP 100 give Y 150; as in the upward case, the value is rounded
                    ' into the Integer local.
                    Dim Y As Integer = (Top + DisP)
                    SinglePlateStruct.PriPlate.Trans(Trans).Defects(Defect).Rect.Y = Y
                    SinglePlateStruct.PriPlate.Trans(Trans).Defects(Defect).Rect.Width = SinglePlateStruct.PriPlate.DefectWidth
                    SinglePlateStruct.PriPlate.Trans(Trans).Defects(Defect).Rect.Height = SinglePlateStruct.PriPlate.DefectLength
                Next
            End If
        Else
            If ToTop = True Then
                For Defect As Integer = 0 To NumOfDefectData - 1
                    Dim Dis As Integer = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(Defect).Distance
                    Dim Channel As Integer = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(Defect).Channel
                    Dim Loss As Integer = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(Defect).Loss
                    Dim DisP As Double = Dis * SinglePlateStruct.PriPlate.Scale

                    SinglePlateStruct.PriPlate.Trans(Trans).Defects(Defect).Loss = Loss
                    SinglePlateStruct.PriPlate.Trans(Trans).Defects(Defect).Channel = Channel

                    ' X = Right - DefectWidth * Channel puts the rectangle's right side at Right -
                    ' DefectWidth * (Channel - 1). Right 300, DefectWidth 8 and Channel 3 give X
                    ' 276, so the rectangle spans 276 to 284.
                    SinglePlateStruct.PriPlate.Trans(Trans).Defects(Defect).Rect.X = (Right - SinglePlateStruct.PriPlate.DefectWidth * (Channel))
                    ' Same upward placement as the left-side case, but Y stays a Double here, so
                    ' any rounding happens only when it is stored into Rect.Y.
                    Dim Y As Double = Bottom - DisP - SinglePlateStruct.PriPlate.DefectLength
                    SinglePlateStruct.PriPlate.Trans(Trans).Defects(Defect).Rect.Y = Y
                    SinglePlateStruct.PriPlate.Trans(Trans).Defects(Defect).Rect.Width = SinglePlateStruct.PriPlate.DefectWidth
                    SinglePlateStruct.PriPlate.Trans(Trans).Defects(Defect).Rect.Height = SinglePlateStruct.PriPlate.DefectLength
                Next
            Else
                For Defect As Integer = 0 To NumOfDefectData - 1
                    Dim Dis As Integer = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(Defect).Distance
                    Dim Channel As Integer = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(Defect).Channel
                    Dim Loss As Integer = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(Defect).Loss
                    Dim DisP As Double = Dis * SinglePlateStruct.PriPlate.Scale

                    SinglePlateStruct.PriPlate.Trans(Trans).Defects(Defect).Loss = Loss
                    SinglePlateStruct.PriPlate.Trans(Trans).Defects(Defect).Channel = Channel

                    ' As in the other right-side branch, channel 1 sits flush against the right
                    ' edge and higher channels step left.
                    SinglePlateStruct.PriPlate.Trans(Trans).Defects(Defect).Rect.X = (Right - SinglePlateStruct.PriPlate.DefectWidth * (Channel))
                    ' Downward placement from Top, matching the left-side downward branch: Top 50
                    ' and DisP 100 start the rectangle at 150.
                    Dim Y As Double = (Top + DisP)
                    SinglePlateStruct.PriPlate.Trans(Trans).Defects(Defect).Rect.Y = Y
                    SinglePlateStruct.PriPlate.Trans(Trans).Defects(Defect).Rect.Width = SinglePlateStruct.PriPlate.DefectWidth
                    SinglePlateStruct.PriPlate.Trans(Trans).Defects(Defect).Rect.Height = SinglePlateStruct.PriPlate.DefectLength
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds PlateCoor.Trans for one plate: one track rectangle per transverse of TankData.Tank
    ''' and one rectangle per Nots span, then defect rectangles through PrimaryTransDefects.
    ''' PlateReference names the corner that distances are measured from (BL, BR, TR or TL, any
    ''' case). Whether ScanDirection is "SAME" decides if a track is anchored to the top or the
    ''' bottom edge. ScaledTrackwidth is already in drawing units; every other length is multiplied
    ''' by PlateCoor.Scale.
    ''' </summary>
    Private Sub PrimaryFillTransDefects(Row As Integer, Plate As Integer, PlateLeft As Integer, PlateRight As Integer, PlateTop As Integer,
                                        PlateBottom As Integer, ScaledTrackwidth As Double, PlateReference As String)
        ' Row and Plate are 1-based, hence the -1 on each index.
        Dim NumOfTransverse As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse.Length

        ' Replaces any earlier track array; with no transverses the bound is -1, the array is
        ' empty and nothing else is computed.
        SinglePlateStruct.PlateCoor.Trans = New SinglePlateStruct.Trans(NumOfTransverse - 1) {}

        ' ToUpper makes the match case-insensitive, and PlateReference must not be Nothing. Any
        ' other value leaves the new array with default-valued entries and computes no Nots or
        ' defects.
        Select Case PlateReference.ToUpper
            Case "BL"
                For Trans As Integer = 0 To NumOfTransverse - 1
                    ' On a bottom-referenced plate, SAME tracks are anchored to the bottom edge
                    ' and other directions to the top. ScanDirection must not be Nothing.
                    If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).ScanDirection.ToUpper = "SAME" Then
                        ' Left-referenced plates measure DistanceX in from PlateLeft, and the
                        ' track's left side sits at that point.
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.X = (PlateLeft + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceX * SinglePlateStruct.PlateCoor.Scale)
                        ' A bottom-anchored track starts Length above PlateBottom and, with the
                        ' height below, ends DistanceY short of it. Length 100, DistanceY 10,
                        ' Scale 2 and PlateBottom 500 give Y 300 and Height 180, so the lower edge
                        ' is at 480.
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Y = (PlateBottom - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).Length * SinglePlateStruct.PlateCoor.Scale)
                        ' Height is (Length - DistanceY) * Scale in every branch; only the point
                        ' the span starts from changes.
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).Length * SinglePlateStruct.PlateCoor.Scale - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceY * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Width = ScaledTrackwidth

                        ' NumOfNots is an upper bound, not a count: an empty NotsArr gives -1,
                        ' ReDim then makes an empty array, and the loop is skipped.
                        Dim NumOfNots As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr.Length - 1

                        ' ReDim without Preserve gives a fresh array, so Nots from an earlier fill
                        ' are dropped.
                        ReDim SinglePlateStruct.PlateCoor.Trans(Trans).Nots(NumOfNots)

                        For Nots As Integer = 0 To NumOfNots
                            ' Each Nots rectangle shares the track's X and width and covers only a
                            ' vertical slice of it.
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.X = SinglePlateStruct.PlateCoor.Trans(Trans).Rect.X
                            ' In a bottom-anchored track, Start and Ends are measured up from
                            ' PlateBottom, so the top of the span is at Ends. Start 30, Ends 45,
                            ' Scale 2 and PlateBottom 500 give a span from 410 to 440.
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.Y = (PlateBottom - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr(Nots).Ends * SinglePlateStruct.PlateCoor.Scale)
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.Width = ScaledTrackwidth
                            ' Height is (Ends - Start) * Scale, so an Ends below Start gives a
                            ' negative height.
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.Height = ((TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr(Nots).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr(Nots).Start) * SinglePlateStruct.PlateCoor.Scale)
                        Next

                        ' Bottom-anchored tracks pass True, True in this method, so their defects
                        ' are also measured up from the bottom; top-anchored tracks pass False,
                        ' False throughout.
                        PrimaryTransDefects(True, True, Row, Plate, Trans)
                    Else
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.X = (PlateLeft + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceX * SinglePlateStruct.PlateCoor.Scale)
                        ' A top-anchored track starts DistanceY below PlateTop and runs down to
                        ' PlateTop + Length * Scale. PlateTop 50, DistanceY 10, Length 100 and
                        ' Scale 2 give Y 70 and Height 180, so the lower edge is at 250.
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Y = (PlateTop + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceY * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).Length * SinglePlateStruct.PlateCoor.Scale - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceY * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Width = ScaledTrackwidth

                        Dim NumOfNots As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr.Length - 1

                        ReDim SinglePlateStruct.PlateCoor.Trans(Trans).Nots(NumOfNots)

                        For Nots As Integer = 0 To NumOfNots
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.X = SinglePlateStruct.PlateCoor.Trans(Trans).Rect.X
                            ' In a top-anchored track, Start is measured down from PlateTop. Start
                            ' 30, Ends 45, Scale 2 and PlateTop 50 give a span from 110 to 140.
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.Y = (PlateTop + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr(Nots).Start * SinglePlateStruct.PlateCoor.Scale)
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.Width = ScaledTrackwidth
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.Height = ((TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr(Nots).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr(Nots).Start) * SinglePlateStruct.PlateCoor.Scale)
                        Next

                        ' Defects of a top-anchored track are measured down from the top, matching
                        ' where the track is placed.
                        PrimaryTransDefects(False, False, Row, Plate, Trans)
                    End If
                Next
            ' For a bottom-right reference the vertical placement follows BL; only X is mirrored.
            Case "BR"
                For Trans As Integer = 0 To NumOfTransverse - 1
                    If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).ScanDirection.ToUpper = "SAME" Then
                        ' DistanceX is measured in from PlateRight, and the track width is
                        ' subtracted so the track's right side, not its left, lies at that point.
                        ' PlateRight 400, DistanceX 20, Scale 2 and width 12 give X 348.
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.X = (PlateRight - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceX * SinglePlateStruct.PlateCoor.Scale - ScaledTrackwidth)
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Y = (PlateBottom - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).Length * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).Length * SinglePlateStruct.PlateCoor.Scale - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceY * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Width = ScaledTrackwidth

                        Dim NumOfNots As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr.Length - 1

                        ReDim SinglePlateStruct.PlateCoor.Trans(Trans).Nots(NumOfNots)

                        For Nots As Integer = 0 To NumOfNots
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.X = SinglePlateStruct.PlateCoor.Trans(Trans).Rect.X
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.Y = (PlateBottom - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr(Nots).Ends * SinglePlateStruct.PlateCoor.Scale)
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.Width = ScaledTrackwidth
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.Height = ((TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr(Nots).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr(Nots).Start) * SinglePlateStruct.PlateCoor.Scale)
                        Next

                        PrimaryTransDefects(True, True, Row, Plate, Trans)
                    Else
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.X = (PlateRight - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceX * SinglePlateStruct.PlateCoor.Scale - ScaledTrackwidth)
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Y = (PlateTop + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceY * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).Length * SinglePlateStruct.PlateCoor.Scale - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceY * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Width = ScaledTrackwidth

                        Dim NumOfNots As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr.Length - 1

                        ReDim SinglePlateStruct.PlateCoor.Trans(Trans).Nots(NumOfNots)

                        For Nots As Integer = 0 To NumOfNots
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.X = SinglePlateStruct.PlateCoor.Trans(Trans).Rect.X
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.Y = (PlateTop + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr(Nots).Start * SinglePlateStruct.PlateCoor.Scale)
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.Width = ScaledTrackwidth
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.Height = ((TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr(Nots).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr(Nots).Start) * SinglePlateStruct.PlateCoor.Scale)
                        Next

                        PrimaryTransDefects(False, False, Row, Plate, Trans)
                    End If
                Next
            ' A top-right reference swaps the anchors: SAME tracks hang from PlateTop and other
            ' directions rise from PlateBottom, the reverse of the bottom references.
            Case "TR"
                For Trans As Integer = 0 To NumOfTransverse - 1
                    If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).ScanDirection.ToUpper = "SAME" Then
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.X = (PlateRight - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceX * SinglePlateStruct.PlateCoor.Scale - ScaledTrackwidth)
                        ' SAME on a top-referenced plate uses the top anchor, with the same Y and
                        ' height formulas as the non-SAME branches of BL and BR.
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Y = (PlateTop + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceY * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).Length * SinglePlateStruct.PlateCoor.Scale - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceY * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Width = ScaledTrackwidth

                        Dim NumOfNots As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr.Length - 1

                        ReDim SinglePlateStruct.PlateCoor.Trans(Trans).Nots(NumOfNots)

                        For Nots As Integer = 0 To NumOfNots
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.X = SinglePlateStruct.PlateCoor.Trans(Trans).Rect.X
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.Y = (PlateTop + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr(Nots).Start * SinglePlateStruct.PlateCoor.Scale)
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.Width = ScaledTrackwidth
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.Height = ((TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr(Nots).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr(Nots).Start) * SinglePlateStruct.PlateCoor.Scale)
                        Next

                        ' The track is top-anchored, so its defects run downward from Top.
                        PrimaryTransDefects(False, False, Row, Plate, Trans)
                    Else
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.X = (PlateRight - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceX * SinglePlateStruct.PlateCoor.Scale - ScaledTrackwidth)
                        ' Non-SAME on a top-referenced plate is anchored to the bottom edge, as
                        ' SAME is for BL and BR.
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Y = (PlateBottom - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).Length * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).Length * SinglePlateStruct.PlateCoor.Scale - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceY * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Width = ScaledTrackwidth

                        Dim NumOfNots As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr.Length - 1

                        ReDim SinglePlateStruct.PlateCoor.Trans(Trans).Nots(NumOfNots)

                        For Nots As Integer = 0 To NumOfNots
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.X = SinglePlateStruct.PlateCoor.Trans(Trans).Rect.X
                            ' Bottom-anchored Nots span, placed from Ends as in the BL SAME
                            ' branch.
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.Y = (PlateBottom - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr(Nots).Ends * SinglePlateStruct.PlateCoor.Scale)
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.Width = ScaledTrackwidth
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.Height = ((TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr(Nots).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr(Nots).Start) * SinglePlateStruct.PlateCoor.Scale)
                        Next

                        ' The track is bottom-anchored again, hence True, True.
                        PrimaryTransDefects(True, True, Row, Plate, Trans)
                    End If
                Next
            ' For a top-left reference, X is placed as in BL and the vertical anchors follow TR.
            Case "TL"
                For Trans As Integer = 0 To NumOfTransverse - 1
                    If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).ScanDirection.ToUpper = "SAME" Then
                        ' DistanceX is measured from PlateLeft, as for BL.
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.X = (PlateLeft + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceX * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Y = (PlateTop + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceY * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).Length * SinglePlateStruct.PlateCoor.Scale - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceY * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Width = ScaledTrackwidth

                        Dim NumOfNots As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr.Length - 1

                        ReDim SinglePlateStruct.PlateCoor.Trans(Trans).Nots(NumOfNots)

                        For Nots As Integer = 0 To NumOfNots
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.X = SinglePlateStruct.PlateCoor.Trans(Trans).Rect.X
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.Y = (PlateTop + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr(Nots).Start * SinglePlateStruct.PlateCoor.Scale)
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.Width = ScaledTrackwidth
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.Height = ((TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr(Nots).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr(Nots).Start) * SinglePlateStruct.PlateCoor.Scale)
                        Next


                        ' Top-anchored, so defects are measured down from the top.
                        PrimaryTransDefects(False, False, Row, Plate, Trans)
                    Else
                        ' Non-SAME on a top-left plate rises from PlateBottom.
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.X = (PlateLeft + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceX * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Y = (PlateBottom - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).Length * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).Length * SinglePlateStruct.PlateCoor.Scale - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceY * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Width = ScaledTrackwidth

                        Dim NumOfNots As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr.Length - 1

                        ReDim SinglePlateStruct.PlateCoor.Trans(Trans).Nots(NumOfNots)

                        For Nots As Integer = 0 To NumOfNots
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.X = SinglePlateStruct.PlateCoor.Trans(Trans).Rect.X
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.Y = (PlateBottom - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr(Nots).Ends * SinglePlateStruct.PlateCoor.Scale)
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.Width = ScaledTrackwidth
                            SinglePlateStruct.PlateCoor.Trans(Trans).Nots(Nots).Rect.Height = ((TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr(Nots).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).NotsArr(Nots).Start) * SinglePlateStruct.PlateCoor.Scale)
                        Next

                        ' Bottom-anchored, matching the TR non-SAME branch.
                        PrimaryTransDefects(True, True, Row, Plate, Trans)
                    End If
                Next
        End Select

    End Sub

#End Region


End Class
