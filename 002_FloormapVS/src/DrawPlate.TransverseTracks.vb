' Turns the transverse scan tracks stored for one plate in TankData into scaled drawing rectangles
' in SinglePlateStruct.PlateCoor.Trans, and gives each track one rectangle per "not" entry. The
' corner named by PlateReference decides whether X is measured from the plate's left or right
' edge. Each track's ScanDirection, combined with that corner, decides whether its Y span is
' measured down from the top or up from the bottom. Each track is passed to TransDefects right
' after its rectangles are filled. SinglePlateStruct.PlateCoor.Scale must already be set before
' the fill runs, because every millimetre value is multiplied by it.
Partial Public Class DrawPlate
    Inherits FillGraphicData

    ''' <summary>
    ''' Row and Plate are 1-based, which is why every lookup subtracts 1. The plate bounds and
    ''' ScaledTrackwidth are already in drawing units, while DistanceX, DistanceY, Length, Start and
    ''' Ends are raw values scaled here by PlateCoor.Scale.
    ''' </summary>
    Private Sub FillTransDefects(Row As Integer, Plate As Integer, PlateLeft As Integer, PlateRight As Integer,
                                 PlateTop As Integer, PlateBottom As Integer, ScaledTrackwidth As Double, PlateReference As String)
        'Fill transverse defects
        'PlateReference can be BL=BottomLeft, TL=TopLeft, TR=TopRight, BR=bottom Right

        Dim TransLen As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse.Length
        ' ReDim without Preserve throws away any tracks left from an earlier plate. If TransLen is
        ' 0 the array is empty and every loop below is skipped. If PlateReference matches no case,
        ' the array stays resized but holds only default entries, and TransDefects is never
        ' called.
        ReDim SinglePlateStruct.PlateCoor.Trans(TransLen - 1)
        Dim T As Integer
        ' Scaled width covered by the consumed channels, used only to size the offset correction
        ' below. For example, Scale 0.5 × DefectWidthinMM 2 × 3 channels gives 3.
        Dim TransArrayHalfWidth As Double = SinglePlateStruct.PlateCoor.Scale * Common.CommonAtt.DefectWidthinMM * Common.CommonAtt.NumberOfChannelsToConsume
        Dim ScanOffsetCorrectionWidth As Double = 0
        ' `And` evaluates both operands every time. The correction applies only when the plate has
        ' a positive width offset and MachineUsed is non-zero; otherwise it stays 0 and X
        ' positions are unshifted.
        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).FloormapDataWidthOffset > 0 And Common.CommonAtt.MachineUsed <> 0 Then
            Dim OffsetCorrectionWidth As Double = TankData.Tank.Row(Row - 1).Plates(Plate - 1).FloormapDataWidthOffset / Common.CommonAtt.DefectWidthinMM_3D
            ' The result is zero or negative. With offset 4, DefectWidthinMM_3D 2 and
            ' TransArrayHalfWidth 3, it becomes -(4/2 × 3) = -6.
            ScanOffsetCorrectionWidth -= (OffsetCorrectionWidth * TransArrayHalfWidth)
        End If


        ' ToUpper makes the corner match case-insensitive. The left corners (BL, TL) place X from
        ' PlateLeft; the right corners (BR, TR) place X from PlateRight.
        Select Case PlateReference.ToUpper
            ' For a bottom corner, "SAME" tracks are measured up from PlateBottom, and any other
            ' direction is measured down from PlateTop.
            Case = "BL"
                For T = 0 To TransLen - 1
                    'Define array for rows. Actually an array for each row, but that would be inefficient. Now one array for all.
                    '----setting centres. 
                    If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).ScanDirection.ToUpper = "SAME" Then
                        ' The track's left edge sits DistanceX scaled from PlateLeft. Subtracting
                        ' the non-positive correction moves it further right: PlateLeft 100,
                        ' DistanceX 40, Scale 0.5 and correction -6 give 100 + 20 + 6 = 126.
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.X = PlateLeft + (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).DistanceX * SinglePlateStruct.PlateCoor.Scale) - ScanOffsetCorrectionWidth
                        ' Measured upward, the rectangle's top is the far end of the track, Length
                        ' scaled above PlateBottom.
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.Y = PlateBottom - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).Length * SinglePlateStruct.PlateCoor.Scale)
                        ' The track spans DistanceY to Length from the reference edge. With Length
                        ' 400, DistanceY 100 and Scale 0.5, Y is PlateBottom - 200 and Height is
                        ' 150, so the rectangle ends at PlateBottom - 50.
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).Length * SinglePlateStruct.PlateCoor.Scale) - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).DistanceY * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.Width = ScaledTrackwidth
                        ' An empty NotsArr gives -1, so ReDim makes an empty Nots array and the
                        ' inner loop does not run.
                        Dim NotsArrLen As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr.Length - 1
                        ReDim SinglePlateStruct.PlateCoor.Trans(T).Nots(NotsArrLen)
                        'Fill nots if present
                        For N = 0 To NotsArrLen
                            ' Any exception here is swallowed, and that not keeps whatever values
                            ' were already assigned, starting from defaults. The remaining nots
                            ' still get filled.
                            Try
                                ' Nots share the track's horizontal position and width, so they
                                ' overlay the track column exactly.
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.X = SinglePlateStruct.PlateCoor.Trans(T).Rect.X
                                ' When measured upward, the not's top edge is its Ends value above
                                ' PlateBottom, so the rectangle covers Start to Ends.
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.Y = PlateBottom - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr(N).Ends * SinglePlateStruct.PlateCoor.Scale)
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.Width = ScaledTrackwidth
                                ' Assumes Ends is at least Start. A reversed pair gives a negative
                                ' height rather than an exception.
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr(N).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr(N).Start) * SinglePlateStruct.PlateCoor.Scale
                            Catch ex As Exception

                            End Try

                        Next
                        ' Called only after Trans(T) and all its Nots are filled. The True, True
                        ' pair accompanies every upward-measured track in all four corners.
                        TransDefects(True, True, Row, Plate, T)
                    Else
                        ' X does not depend on scan direction, only on the corner.
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.X = PlateLeft + (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).DistanceX * SinglePlateStruct.PlateCoor.Scale) - ScanOffsetCorrectionWidth
                        ' Measured downward, the rectangle starts DistanceY scaled below PlateTop
                        ' and keeps the same height as the upward case.
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.Y = PlateTop + (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).DistanceY * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).Length * SinglePlateStruct.PlateCoor.Scale) - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).DistanceY * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.Width = ScaledTrackwidth
                        Dim NotsArrLen As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr.Length - 1
                        ReDim SinglePlateStruct.PlateCoor.Trans(T).Nots(NotsArrLen)
                        'Fill nots if present
                        For N = 0 To NotsArrLen
                            Try
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.X = SinglePlateStruct.PlateCoor.Trans(T).Rect.X
                                ' When measured downward, the not starts Start scaled below
                                ' PlateTop and extends by (Ends - Start).
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.Y = PlateTop + (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr(N).Start * SinglePlateStruct.PlateCoor.Scale)
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.Width = ScaledTrackwidth
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr(N).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr(N).Start) * SinglePlateStruct.PlateCoor.Scale
                            Catch ex As Exception

                            End Try

                        Next
                        ' False, False accompanies every track measured down from PlateTop.
                        TransDefects(False, False, Row, Plate, T)
                    End If
                Next


            ' Mirror of BL: same vertical rules, with X measured inward from PlateRight.
            Case = "BR"
                'Fill transverse defects 
                For T = 0 To TransLen - 1
                    'Define array for rows. Actually an array for each row, but that would be inefficient. Now one array for all.
                    '----setting centres. 
                    If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).ScanDirection.ToUpper = "SAME" Then
                        ' DistanceX locates the track's right edge from PlateRight, so
                        ' ScaledTrackwidth is subtracted to get the left edge. Adding the
                        ' non-positive correction moves it further left: PlateRight 500, DistanceX
                        ' 40, Scale 0.5, width 4 and correction -6 give 500 - 20 - 4 - 6 = 470.
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.X = PlateRight - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).DistanceX * SinglePlateStruct.PlateCoor.Scale) - ScaledTrackwidth + ScanOffsetCorrectionWidth
                        ' Upward from PlateBottom, as in the BL "SAME" branch.
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.Y = PlateBottom - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).Length * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).Length * SinglePlateStruct.PlateCoor.Scale) - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).DistanceY * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.Width = ScaledTrackwidth
                        Dim NotsArrLen As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr.Length - 1
                        ReDim SinglePlateStruct.PlateCoor.Trans(T).Nots(NotsArrLen)
                        'Fill nots if present
                        For N = 0 To NotsArrLen
                            Try
                                ' Copies the X already mirrored from the right edge.
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.X = SinglePlateStruct.PlateCoor.Trans(T).Rect.X
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.Y = PlateBottom - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr(N).Ends * SinglePlateStruct.PlateCoor.Scale)
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.Width = ScaledTrackwidth
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr(N).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr(N).Start) * SinglePlateStruct.PlateCoor.Scale
                            Catch ex As Exception

                            End Try

                        Next
                        ' Upward-measured, so True, True.
                        TransDefects(True, True, Row, Plate, T)
                    Else
                        ' Same right-edge X as the "SAME" branch; only the vertical origin
                        ' changes.
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.X = PlateRight - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).DistanceX * SinglePlateStruct.PlateCoor.Scale) - ScaledTrackwidth + ScanOffsetCorrectionWidth
                        ' Downward from PlateTop, as in the BL non-"SAME" branch.
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.Y = PlateTop + (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).DistanceY * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).Length * SinglePlateStruct.PlateCoor.Scale) - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).DistanceY * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.Width = ScaledTrackwidth
                        Dim NotsArrLen As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr.Length - 1
                        ReDim SinglePlateStruct.PlateCoor.Trans(T).Nots(NotsArrLen)
                        'Fill nots if present
                        For N = 0 To NotsArrLen
                            Try
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.X = SinglePlateStruct.PlateCoor.Trans(T).Rect.X
                                ' Top-referenced not placement, matching the track above.
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.Y = PlateTop + (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr(N).Start * SinglePlateStruct.PlateCoor.Scale)
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.Width = ScaledTrackwidth
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr(N).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr(N).Start) * SinglePlateStruct.PlateCoor.Scale
                            Catch ex As Exception

                            End Try

                        Next
                        ' Downward-measured, so False, False.
                        TransDefects(False, False, Row, Plate, T)
                    End If
                Next
            ' For a top corner the vertical rule is inverted: "SAME" tracks are measured down from
            ' PlateTop, and other directions up from PlateBottom.
            Case = "TR"
                'Fill transverse defects 
                For T = 0 To TransLen - 1
                    'Define array for rows. Actually an array for each row, but that would be inefficient. Now one array for all.
                    '----setting centres. 
                    If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).ScanDirection.ToUpper = "SAME" Then
                        ' X rule is identical to BR: the right edge sits DistanceX from
                        ' PlateRight, shifted left by the correction.
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.X = PlateRight - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).DistanceX * SinglePlateStruct.PlateCoor.Scale) - ScaledTrackwidth + ScanOffsetCorrectionWidth
                        ' "SAME" at a top corner starts DistanceY below PlateTop.
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.Y = PlateTop + (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).DistanceY * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).Length * SinglePlateStruct.PlateCoor.Scale) - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).DistanceY * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.Width = ScaledTrackwidth
                        Dim NotsArrLen As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr.Length - 1
                        ReDim SinglePlateStruct.PlateCoor.Trans(T).Nots(NotsArrLen)
                        'Fill nots if present
                        For N = 0 To NotsArrLen
                            Try
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.X = SinglePlateStruct.PlateCoor.Trans(T).Rect.X
                                ' Downward not placement, consistent with the track's top origin.
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.Y = PlateTop + (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr(N).Start * SinglePlateStruct.PlateCoor.Scale)
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.Width = ScaledTrackwidth
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr(N).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr(N).Start) * SinglePlateStruct.PlateCoor.Scale
                            Catch ex As Exception

                            End Try

                        Next
                        ' Downward-measured, so False, False, even though the direction is "SAME".
                        TransDefects(False, False, Row, Plate, T)
                    Else
                        ' Right-edge X again; the reference corner alone fixes the horizontal
                        ' edge.
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.X = PlateRight - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).DistanceX * SinglePlateStruct.PlateCoor.Scale) - ScaledTrackwidth + ScanOffsetCorrectionWidth
                        ' A non-"SAME" track at a top corner is measured up from PlateBottom, so
                        ' its top is Length scaled above the bottom.
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.Y = PlateBottom - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).Length * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).Length * SinglePlateStruct.PlateCoor.Scale) - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).DistanceY * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.Width = ScaledTrackwidth
                        Dim NotsArrLen As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr.Length - 1
                        ReDim SinglePlateStruct.PlateCoor.Trans(T).Nots(NotsArrLen)
                        'Fill nots if present
                        For N = 0 To NotsArrLen
                            Try
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.X = SinglePlateStruct.PlateCoor.Trans(T).Rect.X
                                ' Upward not placement: the top edge is at Ends, covering Start to
                                ' Ends from the bottom.
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.Y = PlateBottom - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr(N).Ends * SinglePlateStruct.PlateCoor.Scale)
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.Width = ScaledTrackwidth
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr(N).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr(N).Start) * SinglePlateStruct.PlateCoor.Scale
                            Catch ex As Exception

                            End Try

                        Next
                        ' Upward-measured, so True, True.
                        TransDefects(True, True, Row, Plate, T)
                    End If
                Next
            ' Mirror of TR: vertical rules as TR, X from PlateLeft as in BL.
            Case = "TL"
                'Fill transverse defects 
                For T = 0 To TransLen - 1
                    'Define array for rows. Actually an array for each row, but that would be inefficient. Now one array for all.
                    '----setting centres. 
                    If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).ScanDirection.ToUpper = "SAME" Then
                        ' Left-edge X shifted right by the correction, exactly as in BL.
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.X = PlateLeft + (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).DistanceX * SinglePlateStruct.PlateCoor.Scale) - ScanOffsetCorrectionWidth
                        ' "SAME" at a top corner is measured down from PlateTop.
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.Y = PlateTop + (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).DistanceY * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).Length * SinglePlateStruct.PlateCoor.Scale) - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).DistanceY * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.Width = ScaledTrackwidth
                        Dim NotsArrLen As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr.Length - 1
                        ReDim SinglePlateStruct.PlateCoor.Trans(T).Nots(NotsArrLen)
                        'Fill nots if present
                        For N = 0 To NotsArrLen
                            Try
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.X = SinglePlateStruct.PlateCoor.Trans(T).Rect.X
                                ' Downward not placement from PlateTop.
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.Y = PlateTop + (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr(N).Start * SinglePlateStruct.PlateCoor.Scale)
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.Width = ScaledTrackwidth
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr(N).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr(N).Start) * SinglePlateStruct.PlateCoor.Scale
                            Catch ex As Exception

                            End Try

                        Next
                        ' Downward-measured, so False, False.
                        TransDefects(False, False, Row, Plate, T)
                    Else
                        ' Same left-edge X; only the vertical origin differs from the "SAME"
                        ' branch.
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.X = PlateLeft + (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).DistanceX * SinglePlateStruct.PlateCoor.Scale) - ScanOffsetCorrectionWidth
                        ' Measured up from PlateBottom, spanning DistanceY to Length above it.
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.Y = PlateBottom - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).Length * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).Length * SinglePlateStruct.PlateCoor.Scale) - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).DistanceY * SinglePlateStruct.PlateCoor.Scale)
                        SinglePlateStruct.PlateCoor.Trans(T).Rect.Width = ScaledTrackwidth
                        Dim NotsArrLen As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr.Length - 1
                        ReDim SinglePlateStruct.PlateCoor.Trans(T).Nots(NotsArrLen)
                        'Fill nots if present
                        For N = 0 To NotsArrLen
                            Try
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.X = SinglePlateStruct.PlateCoor.Trans(T).Rect.X
                                ' Upward not placement: the top edge is at Ends above PlateBottom.
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.Y = PlateBottom - (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr(N).Ends * SinglePlateStruct.PlateCoor.Scale)
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.Width = ScaledTrackwidth
                                SinglePlateStruct.PlateCoor.Trans(T).Nots(N).Rect.Height = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr(N).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(T).NotsArr(N).Start) * SinglePlateStruct.PlateCoor.Scale
                            Catch ex As Exception

                            End Try

                        Next
                        ' Upward-measured, so True, True. This is the last call, so each matched
                        ' corner hands every track to TransDefects exactly once.
                        TransDefects(True, True, Row, Plate, T)
                    End If
                Next
        End Select
    End Sub
End Class
