' Lays out, for the plate edit view, the drawing rectangles of one plate's transverse scan tracks,
' their Nots spans and their defects, reading positions from TankData and writing results into the
' shared SinglePlateStruct.EditPlate. VerticalEditTransEditDefects resizes EditPlate.Trans and
' uses the plate corner reference and each track's scan direction to decide whether a track is
' measured from the left or right plate edge and from the top or bottom. It then passes each track
' to VertEditTransEditDefects with flags that are True exactly when the track was measured from
' the left. TransEditDefects places the defects of one track inside that track's already filled
' Trans rectangle, by channel across and by distance along. Both methods apply the same
' channel-width shift, taken from the plate's FloormapDataWidthOffset. Row and Plate are 1-based,
' while track and defect indexes are 0-based.
Option Explicit On

Partial Public Class DrawPlate
    Inherits FillGraphicData

    ''' <summary>
    ''' Fills EditPlate.Trans(0 .. Trn-1) in drawing units. Each track keeps its TankData index, so
    ''' Trans(I) always describes Transverse(I). PlateLeft, PlateRight, PlateTop and PlateBottom are
    ''' the plate's drawn edges, and ScaledTrackWidth becomes the height of every track band.
    ''' </summary>
    Private Sub VerticalEditTransEditDefects(ByVal Row As Integer, ByVal Plate As Integer, ByVal PlateLeft As Integer, ByVal PlateRight As Integer, ByVal PlateTop As Integer, ByVal PlateBottom As Integer, ByVal ScaledTrackWidth As Integer, ByVal PlateReference As String)
        Dim Trn, NotQt, I, Nt As Integer
        Dim Sdir As String

        ' Row and Plate are 1-based, hence the "- 1". Transverse must be an array here, because
        ' .length is read from it directly.
        Trn = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse.length
        I = 0
        Dim WidthofUTchanneltomove As Double
        Dim UTDefectwidth As Double
        ' ReDim throws away any earlier track rectangles. When Trn is 0 this gives an empty array
        ' and every case loop below does nothing.
        ReDim SinglePlateStruct.EditPlate.Trans(Trn - 1)

        ' Drawing width of the channels one defect band takes up. Example: Scale 0.5,
        ' DefectWidthinMM 4 and NumberOfChannelsToConsume 5 give 10.
        UTDefectwidth = SinglePlateStruct.EditPlate.Scale * Common.CommonAtt.DefectWidthinMM * Common.CommonAtt.NumberOfChannelsToConsume 'how wide ... and how many channels
        ' Here the shift starts at the full band width. TransEditDefects starts its shift at half
        ' of it.
        WidthofUTchanneltomove = UTDefectwidth 'width of uts1 plus 1 - if necessary

        Dim WidthtoMove As Double
        WidthtoMove = 0
        ' Both tests must hold. If the offset is zero or negative, or MachineUsed is 0, the shift
        ' stays at the full UTDefectwidth.
        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).FloormapDataWidthOffset > 0.0 And Common.CommonAtt.MachineUsed <> 0 Then 'surepath starts with 640
            ' WidthtoMove counts how many DefectWidthinMM_3D steps the offset covers. Example:
            ' offset 20 and DefectWidthinMM_3D 10 give 2, so the shift becomes 10 - 2 * 10 = -10.
            ' A negative shift moves the track away from its reference edge instead of toward it.
            ' Because these are Double values, a zero divisor gives an infinite value rather than
            ' an exception.
            WidthtoMove = TankData.Tank.Row(Row - 1).Plates(Plate - 1).FloormapDataWidthOffset / Common.CommonAtt.DefectWidthinMM_3D
            WidthofUTchanneltomove = WidthofUTchanneltomove - (WidthtoMove * UTDefectwidth)
        End If

        ' The match ignores case. A reference other than BL, BR, TR or TL leaves every Trans entry
        ' at its default, empty rectangle.
        Select Case (PlateReference.ToUpper)


            ' Bottom-left reference: "SAME" tracks are measured from the left edge, all other
            ' tracks from the right edge, and all of them are measured up from the bottom.
            Case "BL"
                For I = 0 To Trn - 1
                    Sdir = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).ScanDirection
                    ' In VB, comparing a string with Nothing is also true for "". The first track
                    ' with no scan direction therefore ends the loop, and it and every later track
                    ' keep default rectangles.
                    If Sdir = Nothing Then
                        Exit For
                    ElseIf Sdir.ToUpper = "SAME" Then
                        ' A left-anchored track starts DistanceY scaled in from PlateLeft.
                        SinglePlateStruct.EditPlate.Trans(I).Rect.X = PlateLeft + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceY * SinglePlateStruct.EditPlate.Scale
                        ' Places the track's lower edge DistanceX scaled above PlateBottom, then
                        ' moves it down by the shift. Example: PlateBottom 900, ScaledTrackWidth
                        ' 10, DistanceX 100, Scale 0.5 and shift 10 give Y = 900 - 10 - 50 + 10 =
                        ' 850.
                        SinglePlateStruct.EditPlate.Trans(I).Rect.Y = PlateBottom - ScaledTrackWidth - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceX * SinglePlateStruct.EditPlate.Scale) + WidthofUTchanneltomove
                        SinglePlateStruct.EditPlate.Trans(I).Rect.Height = ScaledTrackWidth
                        ' The width covers DistanceY through Length along the track. Example:
                        ' Length 1000, DistanceY 200 and Scale 0.5 give 400. Anchored on the left,
                        ' that band runs from PlateLeft + 100 to PlateLeft + 500.
                        SinglePlateStruct.EditPlate.Trans(I).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).Length * SinglePlateStruct.EditPlate.Scale) - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceY * SinglePlateStruct.EditPlate.Scale)
                        ' NotsArr must be an array. When it is empty, NotQt is -1 and the loop
                        ' below is skipped.
                        NotQt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr.Length - 1
                        ' Allocates one element more than NotsArr holds. The loop never writes
                        ' that last element, so it keeps its default rectangle.
                        ReDim SinglePlateStruct.EditPlate.Trans(I).Nots(NotQt + 1)
                        For Nt = 0 To NotQt
                            ' Nots spans share the track's left origin, so Start is counted from
                            ' PlateLeft in the same way DistanceY is.
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.X = PlateLeft + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(Nt).Start * SinglePlateStruct.EditPlate.Scale
                            ' Each span takes the track's Y and ScaledTrackWidth, so it lies
                            ' exactly on the track band.
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.Y = SinglePlateStruct.EditPlate.Trans(I).Rect.Y
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(Nt).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(Nt).Start) * SinglePlateStruct.EditPlate.Scale
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.Height = ScaledTrackWidth
                        Next
                        ' Trans(I).Rect and its Nots are complete by this point. True, True is
                        ' passed in every branch where the track's X was measured from PlateLeft.
                        Call VertEditTransEditDefects(True, True, Row, Plate, I)
                    Else
                        ' A right-anchored track mirrors the left-anchored one. Example:
                        ' PlateRight 800, Length 1000 and Scale 0.5 give X = 300. With width 400
                        ' the band ends at 700, which is DistanceY (200) scaled short of
                        ' PlateRight.
                        SinglePlateStruct.EditPlate.Trans(I).Rect.X = PlateRight - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).Length * SinglePlateStruct.EditPlate.Scale
                        SinglePlateStruct.EditPlate.Trans(I).Rect.Y = PlateBottom - ScaledTrackWidth - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceX * SinglePlateStruct.EditPlate.Scale) + WidthofUTchanneltomove
                        SinglePlateStruct.EditPlate.Trans(I).Rect.Height = ScaledTrackWidth
                        SinglePlateStruct.EditPlate.Trans(I).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).Length * SinglePlateStruct.EditPlate.Scale) - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceY * SinglePlateStruct.EditPlate.Scale)
                        NotQt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr.Length - 1
                        ReDim SinglePlateStruct.EditPlate.Trans(I).Nots(NotQt + 1)
                        For Nt = 0 To NotQt
                            ' Mirrors the span so that its right end is Start scaled in from
                            ' PlateRight. Example: Start 100, Ends 300 and Scale 0.5 give X =
                            ' PlateRight - 150 and width 100, so the span ends at PlateRight - 50.
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.X = PlateRight - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(Nt).Ends * SinglePlateStruct.EditPlate.Scale
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.Y = SinglePlateStruct.EditPlate.Trans(I).Rect.Y
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(Nt).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(Nt).Start) * SinglePlateStruct.EditPlate.Scale
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.Height = ScaledTrackWidth
                        Next
                        ' False, False is passed in every branch where the track's X was measured
                        ' back from PlateRight.
                        Call VertEditTransEditDefects(False, False, Row, Plate, I)
                    End If
                Next
            ' Bottom-right reference: the opposite of BL, so "SAME" tracks are anchored on the
            ' right and all others on the left, still measured up from the bottom.
            Case "BR"
                For I = 0 To Trn - 1
                    Sdir = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).ScanDirection
                    If Sdir = Nothing Then
                        Exit For
                    ElseIf Sdir.ToUpper = "SAME" Then
                        SinglePlateStruct.EditPlate.Trans(I).Rect.X = PlateRight - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).Length * SinglePlateStruct.EditPlate.Scale
                        SinglePlateStruct.EditPlate.Trans(I).Rect.Y = PlateBottom - ScaledTrackWidth - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceX * SinglePlateStruct.EditPlate.Scale) + WidthofUTchanneltomove
                        SinglePlateStruct.EditPlate.Trans(I).Rect.Height = ScaledTrackWidth
                        SinglePlateStruct.EditPlate.Trans(I).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).Length * SinglePlateStruct.EditPlate.Scale) - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceY * SinglePlateStruct.EditPlate.Scale)
                        NotQt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr.Length - 1
                        ReDim SinglePlateStruct.EditPlate.Trans(I).Nots(NotQt + 1)
                        For Nt = 0 To NotQt
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.X = PlateRight - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(Nt).Ends * SinglePlateStruct.EditPlate.Scale
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.Y = SinglePlateStruct.EditPlate.Trans(I).Rect.Y
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(Nt).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(Nt).Start) * SinglePlateStruct.EditPlate.Scale
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.Height = ScaledTrackWidth
                        Next
                        ' Right-anchored track, so both flags are False.
                        Call VertEditTransEditDefects(False, False, Row, Plate, I)
                    Else
                        SinglePlateStruct.EditPlate.Trans(I).Rect.X = PlateLeft + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceY * SinglePlateStruct.EditPlate.Scale
                        SinglePlateStruct.EditPlate.Trans(I).Rect.Y = PlateBottom - ScaledTrackWidth - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceX * SinglePlateStruct.EditPlate.Scale) + WidthofUTchanneltomove
                        SinglePlateStruct.EditPlate.Trans(I).Rect.Height = ScaledTrackWidth
                        SinglePlateStruct.EditPlate.Trans(I).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).Length * SinglePlateStruct.EditPlate.Scale) - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceY * SinglePlateStruct.EditPlate.Scale)
                        NotQt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr.Length - 1
                        ReDim SinglePlateStruct.EditPlate.Trans(I).Nots(NotQt + 1)
                        For Nt = 0 To NotQt
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.X = PlateLeft + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(Nt).Start * SinglePlateStruct.EditPlate.Scale
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.Y = SinglePlateStruct.EditPlate.Trans(I).Rect.Y
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(Nt).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(Nt).Start) * SinglePlateStruct.EditPlate.Scale
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.Height = ScaledTrackWidth
                        Next
                        ' Left-anchored track, so both flags are True.
                        Call VertEditTransEditDefects(True, True, Row, Plate, I)
                    End If
                Next
            ' Top-right reference: "SAME" tracks are anchored on the right and all others on the
            ' left. Y is now measured down from PlateTop.
            Case "TR"
                For I = 0 To Trn - 1
                    Sdir = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).ScanDirection
                    If Sdir = Nothing Then
                        Exit For
                    ElseIf Sdir.ToUpper = "SAME" Then
                        SinglePlateStruct.EditPlate.Trans(I).Rect.X = PlateRight - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).Length * SinglePlateStruct.EditPlate.Scale
                        ' Mirrors the bottom case: the track's upper edge sits DistanceX scaled
                        ' below PlateTop, and a positive shift moves it up toward the top edge.
                        ' Example: PlateTop 100, DistanceX 100, Scale 0.5 and shift 10 give 140.
                        SinglePlateStruct.EditPlate.Trans(I).Rect.Y = PlateTop + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceX * SinglePlateStruct.EditPlate.Scale - WidthofUTchanneltomove
                        SinglePlateStruct.EditPlate.Trans(I).Rect.Height = ScaledTrackWidth
                        SinglePlateStruct.EditPlate.Trans(I).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).Length * SinglePlateStruct.EditPlate.Scale) - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceY * SinglePlateStruct.EditPlate.Scale)
                        NotQt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr.Length - 1
                        ReDim SinglePlateStruct.EditPlate.Trans(I).Nots(NotQt + 1)
                        For Nt = 0 To NotQt
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.X = PlateRight - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(Nt).Ends * SinglePlateStruct.EditPlate.Scale
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.Y = SinglePlateStruct.EditPlate.Trans(I).Rect.Y
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(Nt).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(Nt).Start) * SinglePlateStruct.EditPlate.Scale
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.Height = ScaledTrackWidth
                        Next
                        Call VertEditTransEditDefects(False, False, Row, Plate, I)
                    Else
                        SinglePlateStruct.EditPlate.Trans(I).Rect.X = PlateLeft + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceY * SinglePlateStruct.EditPlate.Scale
                        SinglePlateStruct.EditPlate.Trans(I).Rect.Y = PlateTop + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceX * SinglePlateStruct.EditPlate.Scale - WidthofUTchanneltomove
                        SinglePlateStruct.EditPlate.Trans(I).Rect.Height = ScaledTrackWidth
                        SinglePlateStruct.EditPlate.Trans(I).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).Length * SinglePlateStruct.EditPlate.Scale) - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceY * SinglePlateStruct.EditPlate.Scale)
                        NotQt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr.Length - 1
                        ReDim SinglePlateStruct.EditPlate.Trans(I).Nots(NotQt + 1)
                        For Nt = 0 To NotQt
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.X = PlateLeft + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(Nt).Start * SinglePlateStruct.EditPlate.Scale
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.Y = SinglePlateStruct.EditPlate.Trans(I).Rect.Y
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(Nt).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(Nt).Start) * SinglePlateStruct.EditPlate.Scale
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.Height = ScaledTrackWidth
                        Next
                        Call VertEditTransEditDefects(True, True, Row, Plate, I)
                    End If
                Next
            ' Top-left reference: "SAME" tracks are anchored on the left as in BL, all others on
            ' the right, with Y measured down from the top.
            Case "TL"
                For I = 0 To Trn - 1
                    Sdir = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).ScanDirection
                    If Sdir = Nothing Then
                        Exit For
                    ElseIf Sdir.ToUpper = "SAME" Then
                        SinglePlateStruct.EditPlate.Trans(I).Rect.X = PlateLeft + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceY * SinglePlateStruct.EditPlate.Scale
                        SinglePlateStruct.EditPlate.Trans(I).Rect.Y = PlateTop + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceX * SinglePlateStruct.EditPlate.Scale - WidthofUTchanneltomove
                        SinglePlateStruct.EditPlate.Trans(I).Rect.Height = ScaledTrackWidth
                        SinglePlateStruct.EditPlate.Trans(I).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).Length * SinglePlateStruct.EditPlate.Scale) - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceY * SinglePlateStruct.EditPlate.Scale)
                        ' Only this branch also calls VertTransDefects. It does so with True,
                        ' True, right after the track rectangle is set and before its Nots are
                        ' filled.
                        Call VertTransDefects(True, True, Row, Plate, I)
                        NotQt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr.Length - 1
                        ReDim SinglePlateStruct.EditPlate.Trans(I).Nots(NotQt + 1)
                        For Nt = 0 To NotQt
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.X = PlateLeft + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(Nt).Start * SinglePlateStruct.EditPlate.Scale
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.Y = SinglePlateStruct.EditPlate.Trans(I).Rect.Y
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(Nt).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(Nt).Start) * SinglePlateStruct.EditPlate.Scale
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.Height = ScaledTrackWidth
                        Next
                        ' Left-anchored track, so both flags are True.
                        Call VertEditTransEditDefects(True, True, Row, Plate, I)
                    Else
                        SinglePlateStruct.EditPlate.Trans(I).Rect.X = PlateRight - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).Length * SinglePlateStruct.EditPlate.Scale
                        SinglePlateStruct.EditPlate.Trans(I).Rect.Y = PlateTop + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceX * SinglePlateStruct.EditPlate.Scale - WidthofUTchanneltomove
                        SinglePlateStruct.EditPlate.Trans(I).Rect.Height = ScaledTrackWidth
                        SinglePlateStruct.EditPlate.Trans(I).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).Length * SinglePlateStruct.EditPlate.Scale) - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceY * SinglePlateStruct.EditPlate.Scale)
                        NotQt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr.Length - 1
                        ReDim SinglePlateStruct.EditPlate.Trans(I).Nots(NotQt + 1)
                        For Nt = 0 To NotQt
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.X = PlateRight - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(Nt).Ends * SinglePlateStruct.EditPlate.Scale
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.Y = SinglePlateStruct.EditPlate.Trans(I).Rect.Y
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(Nt).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(Nt).Start) * SinglePlateStruct.EditPlate.Scale
                            SinglePlateStruct.EditPlate.Trans(I).Nots(Nt).Rect.Height = ScaledTrackWidth
                        Next
                        ' Right-anchored track, so both flags are False.
                        Call VertEditTransEditDefects(False, False, Row, Plate, I)
                    End If
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Builds EditPlate.Trans(Trans).Defects from the track's DefectArr. It places each defect
    ''' inside Trans(Trans).Rect, so that rectangle must already be filled. LeftSide chooses which
    ''' side of the track channel 0 starts from, and ToTop chooses whether distance is counted up
    ''' from the track's bottom or down from its top. Every defect box is DefectWidth by
    ''' DefectLength.
    ''' </summary>
    Private Sub TransEditDefects(ByVal LeftSide As Boolean, ByVal ToTop As Boolean, ByVal Row As Integer, ByVal Plate As Integer, ByVal Trans As Integer)
        Dim DefQt, I, BtmCoord As Integer
        Dim DefTop As Integer
        Dim Dfstart, DefChannel, DefLoss As Integer
        Dim DefDistance, Top As Double

        ' DefectArr must be an array. With zero defects, Defects becomes empty and no branch loop
        ' runs.
        DefQt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr.length

        ' Replaces any defects placed earlier for this track.
        ReDim SinglePlateStruct.EditPlate.Trans(Trans).Defects(DefQt - 1)

        BtmCoord = SinglePlateStruct.EditPlate.PlateDimens.Bottom
        Dim PLeftCoord As Integer
        PLeftCoord = SinglePlateStruct.EditPlate.PlateDimens.Left

        Dim PTopCoord As Integer
        PTopCoord = SinglePlateStruct.EditPlate.PlateDimens.Top

        Dim PrtCoord As Integer
        PrtCoord = SinglePlateStruct.EditPlate.PlateDimens.Right
        Dim WidthofUTchanneltomove As Double

        Dim UTDefectwidth As Double
        Dim UTDefectwidthmid As Double
        Dim WidthtoMove As Double
        ' This is the same band width that VerticalEditTransEditDefects computes.
        UTDefectwidth = SinglePlateStruct.EditPlate.Scale * Common.CommonAtt.DefectWidthinMM * Common.CommonAtt.NumberOfChannelsToConsume 'how wide ... and how many channels
        ' The shift here starts at half the band. Example: a band width of 10 gives 5.
        UTDefectwidthmid = UTDefectwidth / 2 'width of uts1 plus 1 - if necessary
        WidthtoMove = 0
        WidthofUTchanneltomove = UTDefectwidthmid

        ' The same offset rule as for the tracks, applied to the half-band start. Example: band
        ' 10, offset 20 and DefectWidthinMM_3D 10 give 5 - 2 * 10 = -15.
        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).FloormapDataWidthOffset > 0.0 And Common.CommonAtt.MachineUsed <> 0 Then 'surepath starts with 640
            WidthtoMove = TankData.Tank.Row(Row - 1).Plates(Plate - 1).FloormapDataWidthOffset / Common.CommonAtt.DefectWidthinMM_3D
            WidthofUTchanneltomove = WidthofUTchanneltomove - (WidthtoMove * UTDefectwidth)
        End If

        ' The four branches differ only in where X and Y start. LeftSide picks the horizontal
        ' edge, and ToTop picks bottom-up or top-down distance.
        If LeftSide = True Then
            If ToTop Then
                For I = 0 To DefQt - 1

                    Dfstart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(I).Distance
                    DefChannel = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(I).Channel
                    DefLoss = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(I).Loss

                    ' DefDistance is the defect's distance from the track's own start, in drawing units.
                    ' Example: Distance 600, DistanceY 200 and Scale 0.5 give 200.
                    DefDistance = (Dfstart - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceY) * SinglePlateStruct.EditPlate.Scale

                    ' Loss and Channel are copied unchanged from the source defect. Only the
                    ' rectangle is derived.
                    SinglePlateStruct.EditPlate.Trans(Trans).Defects(I).Loss = DefLoss
                    SinglePlateStruct.EditPlate.Trans(Trans).Defects(I).Channel = DefChannel

                    ' Channels step rightward from the track's left edge, with channel 0 offset by
                    ' the shift. Example: Left 100, DefectWidth 4, Channel 3 and shift 5 give X =
                    ' 117.
                    SinglePlateStruct.EditPlate.Trans(Trans).Defects(I).Rect.X = SinglePlateStruct.EditPlate.Trans(Trans).Rect.Left + SinglePlateStruct.EditPlate.DefectWidth * DefChannel + WidthofUTchanneltomove
                    ' The defect's lower edge sits DefDistance above the track bottom. Example:
                    ' Bottom 500, DefDistance 200 and DefectLength 8 give DefTop = 292, so the box
                    ' spans 292 to 300. DefTop is an Integer, so this value is a whole number when
                    ' it reaches Rect.Y.
                    DefTop = SinglePlateStruct.EditPlate.Trans(Trans).Rect.Bottom - DefDistance - SinglePlateStruct.EditPlate.DefectLength
                    SinglePlateStruct.EditPlate.Trans(Trans).Defects(I).Rect.Y = DefTop
                    ' Every defect box has the same size, whatever its Loss.
                    SinglePlateStruct.EditPlate.Trans(Trans).Defects(I).Rect.Width = SinglePlateStruct.EditPlate.DefectWidth
                    SinglePlateStruct.EditPlate.Trans(Trans).Defects(I).Rect.Height = SinglePlateStruct.EditPlate.DefectLength

                Next
            Else
                For I = 0 To DefQt - 1
                    Dfstart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(I).Distance
                    DefChannel = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(I).Channel
                    DefLoss = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(I).Loss

                    ' The same distance as in the first branch, measured from the track's
                    ' DistanceY.
                    DefDistance = (Dfstart - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceY) * SinglePlateStruct.EditPlate.Scale

                    SinglePlateStruct.EditPlate.Trans(Trans).Defects(I).Loss = DefLoss
                    SinglePlateStruct.EditPlate.Trans(Trans).Defects(I).Channel = DefChannel

                    ' Channels step leftward from the track's right edge. Example: Right 600,
                    ' DefectWidth 4, Channel 3 and shift 5 give X = 583.
                    SinglePlateStruct.EditPlate.Trans(Trans).Defects(I).Rect.X = SinglePlateStruct.EditPlate.Trans(Trans).Rect.Right - SinglePlateStruct.EditPlate.DefectWidth * DefChannel - WidthofUTchanneltomove
                    ' The defect's upper edge sits DefDistance below the track top. Example: Top
                    ' 100 and DefDistance 200 give 300.
                    DefTop = SinglePlateStruct.EditPlate.Trans(Trans).Rect.Top + DefDistance
                    SinglePlateStruct.EditPlate.Trans(Trans).Defects(I).Rect.Y = DefTop
                    SinglePlateStruct.EditPlate.Trans(Trans).Defects(I).Rect.Width = SinglePlateStruct.EditPlate.DefectWidth
                    SinglePlateStruct.EditPlate.Trans(Trans).Defects(I).Rect.Height = SinglePlateStruct.EditPlate.DefectLength
                Next
            End If

        Else
            ' With LeftSide False, X is always counted back from the track's right edge.
            If ToTop Then
                For I = 0 To DefQt - 1
                    Dfstart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(I).Distance
                    DefChannel = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(I).Channel
                    DefLoss = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(I).Loss

                    DefDistance = (Dfstart - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceY) * SinglePlateStruct.EditPlate.Scale

                    SinglePlateStruct.EditPlate.Trans(Trans).Defects(I).Loss = DefLoss
                    SinglePlateStruct.EditPlate.Trans(Trans).Defects(I).Channel = DefChannel

                    ' X is computed as in the LeftSide, non-ToTop branch, while Y below is counted
                    ' up from the bottom as in the first branch.
                    SinglePlateStruct.EditPlate.Trans(Trans).Defects(I).Rect.X = SinglePlateStruct.EditPlate.Trans(Trans).Rect.Right - SinglePlateStruct.EditPlate.DefectWidth * DefChannel - WidthofUTchanneltomove
                    ' Top is a Double, unlike DefTop in the LeftSide branches, so this value is
                    ' not made a whole number before it reaches Rect.Y.
                    Top = SinglePlateStruct.EditPlate.Trans(Trans).Rect.Bottom - DefDistance - SinglePlateStruct.EditPlate.DefectLength
                    SinglePlateStruct.EditPlate.Trans(Trans).Defects(I).Rect.Y = Top
                    SinglePlateStruct.EditPlate.Trans(Trans).Defects(I).Rect.Width = SinglePlateStruct.EditPlate.DefectWidth
                    SinglePlateStruct.EditPlate.Trans(Trans).Defects(I).Rect.Height = SinglePlateStruct.EditPlate.DefectLength
                Next
            Else
                ' Right side, top-down: the only branch that offsets X by one extra DefectWidth.
                For I = 0 To DefQt - 1
                    Dfstart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(I).Distance
                    DefChannel = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(I).Channel
                    DefLoss = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(I).Loss

                    DefDistance = (Dfstart - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceY) * SinglePlateStruct.EditPlate.Scale

                    SinglePlateStruct.EditPlate.Trans(Trans).Defects(I).Loss = DefLoss
                    SinglePlateStruct.EditPlate.Trans(Trans).Defects(I).Channel = DefChannel


                    ' DefChannel + 1 puts channel 0 in the last DefectWidth before the right edge,
                    ' less the shift.
                    SinglePlateStruct.EditPlate.Trans(Trans).Defects(I).Rect.X = SinglePlateStruct.EditPlate.Trans(Trans).Rect.Right - SinglePlateStruct.EditPlate.DefectWidth * (DefChannel + 1) - WidthofUTchanneltomove
                    ' The upper edge sits DefDistance below the track top, as in the LeftSide,
                    ' non-ToTop branch.
                    Top = SinglePlateStruct.EditPlate.Trans(Trans).Rect.Top + DefDistance
                    SinglePlateStruct.EditPlate.Trans(Trans).Defects(I).Rect.Y = Top
                    SinglePlateStruct.EditPlate.Trans(Trans).Defects(I).Rect.Width = SinglePlateStruct.EditPlate.DefectWidth
                    SinglePlateStruct.EditPlate.Trans(Trans).Defects(I).Rect.Height = SinglePlateStruct.EditPlate.DefectLength
                Next
            End If
        End If
    End Sub
End Class
