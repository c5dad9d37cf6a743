' Turns tank plate scan data into screen rectangles, and sets up the scale and canvas measures
' those rectangles depend on. SetScale fits a maximum length into the smaller side of a control
' and stores the factor in Common.CommonAtt.Scale. VerticalTransDefects then multiplies that
' factor into every plate distance, length and not-region bound it places. Initialize copies a
' control's bounds into the canvas fields and sets IsCanvasInit, which TotalRowLength requires
' before it will sum a row's plate sizes. FindCentreRow and FindCentreX pick middle positions from
' the row count and a given width. Most results go into the shared GraphicsData.DrawData tree or
' class fields rather than being returned.
Option Strict Off
Option Explicit On

Imports System.Math
Partial Public Class FillGraphicData

    ''' <summary>
    ''' Rebuilds GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr with one rectangle per
    ''' transverse scan of the plate, plus one not-rectangle per entry in each scan's NotsArr.
    ''' PlateReference names the corner the distances are measured from (BL, BR, TR or TL, in any
    ''' case). Bottom corners measure DistanceX upward from PlateBottom and top corners measure it
    ''' downward from PlateTop. A scan whose ScanDirection is not SAME is mirrored to the opposite
    ''' side edge. After each scan is placed, VertTransDefects is called with the same row, plate
    ''' and scan index.
    ''' </summary>
    Private Sub VerticalTransDefects(ByVal Row As Integer, ByVal Plate As Integer, ByVal PlateLeft As Integer, ByVal PlateRight As Integer, ByVal PlateTop As Integer, ByVal PlateBottom As Integer, ByVal ScaledTrackWidth As Integer, ByVal PlateReference As String)
        Dim CurrTrans As Integer
        Dim CurrNots As Integer
        Dim RecNots As Integer
        Dim ts As Integer
        Dim ScanDirection As String
        Dim OriginalTrackWidth As Double
        Dim SendTrackWidth As Double
        Dim Offset As Double
        Dim NotsInanArray As Integer
        ' Transverse must be an array here, because its Length is read directly. An empty array
        ' exits before TransArr is touched, so any earlier drawing data for this plate stays in
        ' place.
        ts = TankData.Tank.Row(Row).Plates(Plate).Transverse.Length
        If ts = 0 Then Exit Sub
        CurrTrans = 0
        ' ReDim without Preserve gives a fresh TransArr sized to the scan count, so rectangles
        ' from an earlier call do not survive. If PlateReference matches none of the four cases,
        ' the array is still replaced but nothing is filled in.
        ReDim GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(ts - 1)
        ' The unadjusted track width covers the number of channels consumed. For example,
        ' DefectWidth 2 with 4 channels gives 8.
        OriginalTrackWidth = Common.CommonAtt.DefectWidth * Common.CommonAtt.NumberOfChannelsToConsume
        SendTrackWidth = OriginalTrackWidth
        ' The width is only reduced when the plate has a positive FloormapDataWidthOffset and
        ' MachineUsed is non-zero. Both conditions are evaluated because And does not
        ' short-circuit.
        If TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset > 0 And Common.CommonAtt.MachineUsed <> 0 Then
            ' The offset becomes a fraction of DefectWidthinMM_3D, and the track width shrinks by
            ' that fraction of itself. For example, offset 5 over 10 gives 0.5, so a width of 8
            ' becomes 8 - 0.5*8 = 4.
            Offset = TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset / Common.CommonAtt.DefectWidthinMM_3D
            SendTrackWidth = SendTrackWidth - Offset * (OriginalTrackWidth)
        End If
        ' ToUpper makes the corner match case-insensitive. There is no Case Else, so an unknown
        ' reference leaves every TransArr entry at its default values.
        Select Case PlateReference.ToUpper
            Case "BL"
                ' The four corner cases repeat the same steps. In each one, Width is always
                ' (Length - DistanceY) * Scale, and each not-rectangle shares its scan's Y and
                ' ScaledTrackWidth height. Only the choice of left or right anchor and the Y
                ' formula differ.
                For CurrTrans = 0 To ts - 1
                    ScanDirection = TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).ScanDirection
                    ' A missing or empty ScanDirection is treated as SAME. Any other text except
                    ' SAME, in any case, takes the mirrored branch.
                    If ScanDirection = "" Or ScanDirection = Nothing Then
                        ScanDirection = "SAME"
                    End If
                    If ScanDirection.ToUpper = "SAME" Then
                        ' Left-anchored placement puts the strip over [PlateLeft +
                        ' DistanceY*Scale, PlateLeft + Length*Scale]. For example, PlateLeft 100,
                        ' DistanceY 10, Length 60 and Scale 2 give X = 120 and, on the width line
                        ' below, Width = 120 - 20 = 100.
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.X = PlateLeft + (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).DistanceY * Common.CommonAtt.Scale)
                        ' This is the bottom-corner Y. For example, PlateBottom 500, DistanceX 20,
                        ' Scale 2, ScaledTrackWidth 8 and SendTrackWidth 8 give 500 - 40 - 8 + 8 =
                        ' 452. When the two widths are equal, the strip's top edge sits exactly
                        ' DistanceX*Scale above PlateBottom.
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Y = (PlateBottom - ((TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).DistanceX * Common.CommonAtt.Scale)) - ScaledTrackWidth) + SendTrackWidth
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Height = ScaledTrackWidth
                        ' This is the same width formula used by all eight placements, so the
                        ' anchor choice only moves the strip and never resizes it.
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Width = (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).Length * Common.CommonAtt.Scale) - (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).DistanceY * Common.CommonAtt.Scale)
                        ' When NotsArr is Nothing, NotArr is left as it is. This branch uses an If
                        ' block where the other branches set the loop end to -1; both have the
                        ' same effect.
                        If TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr IsNot Nothing Then
                            NotsInanArray = TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr.Length - 1
                            ReDim GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(NotsInanArray)
                            For RecNots = 0 To NotsInanArray
                                ' A left-anchored not-region starts Start*Scale from PlateLeft.
                                ' For example, Start 15, Ends 25 and Scale 2 give X = PlateLeft +
                                ' 30 and Width = 20.
                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(RecNots).NotRect.X = CSng(PlateLeft + (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr(RecNots).Start * Common.CommonAtt.Scale))
                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(RecNots).NotRect.Y = GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Y
                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(RecNots).NotRect.Width = CSng((TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr(RecNots).Ends - TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr(RecNots).Start) * Common.CommonAtt.Scale)
                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(RecNots).NotRect.Height = CSng(ScaledTrackWidth)
                            Next
                        End If
                        ' The two flags are True exactly in the branches where the strip is
                        ' measured from PlateLeft. They are False where it is measured back from
                        ' PlateRight.
                        Call VertTransDefects(True, True, Row, Plate, CurrTrans)
                    Else
                        ' The mirrored placement covers [PlateRight - Length*Scale, PlateRight -
                        ' DistanceY*Scale]. For example, PlateRight 300, Length 60, DistanceY 10
                        ' and Scale 2 give X = 180 and a right end at 280, the reflection of the
                        ' left-anchored strip.
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.X = PlateRight - (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).Length * Common.CommonAtt.Scale)
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Y = (PlateBottom - ((TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).DistanceX * Common.CommonAtt.Scale)) - ScaledTrackWidth) + SendTrackWidth
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Height = ScaledTrackWidth
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Width = (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).Length * Common.CommonAtt.Scale) - (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).DistanceY * Common.CommonAtt.Scale)
                        ' A loop end of -1 makes the For loop below run zero times when there are
                        ' no not-regions.
                        If TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr Is Nothing Then NotsInanArray = -1 Else NotsInanArray = TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr.Length - 1
                        If TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr IsNot Nothing Then ReDim GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(NotsInanArray)
                        For CurrNots = 0 To NotsInanArray
                            ' A mirrored not-region is reflected by measuring Ends back from
                            ' PlateRight. For example, Ends 25, Start 15, Scale 2 and PlateRight
                            ' 300 give X = 250 and Width = 20, covering [250, 270].
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(CurrNots).NotRect.X = CSng(PlateRight - (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr(CurrNots).Ends * Common.CommonAtt.Scale))
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(CurrNots).NotRect.Y = GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Y
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(CurrNots).NotRect.Width = CSng((TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr(CurrNots).Ends - TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr(CurrNots).Start) * Common.CommonAtt.Scale)
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(CurrNots).NotRect.Height = CSng(ScaledTrackWidth)
                        Next
                        ' False, False marks this strip as measured from PlateRight, matching its
                        ' X formula above.
                        Call VertTransDefects(False, False, Row, Plate, CurrTrans)
                    End If
                Next
            ' From the bottom-right corner, SAME scans are measured from PlateRight and mirrored
            ' scans from PlateLeft. This is the reverse of the BL case, with the same bottom-edge
            ' Y formula.
            Case "BR"
                For CurrTrans = 0 To ts - 1
                    ScanDirection = TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).ScanDirection
                    If ScanDirection = "" Or ScanDirection = Nothing Then
                        ScanDirection = "SAME"
                    End If
                    If ScanDirection.ToUpper = "SAME" Then
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.X = PlateRight - (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).Length * Common.CommonAtt.Scale)
                        ' This gives the same value as the BL formula, with the terms reordered.
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Y = PlateBottom - ScaledTrackWidth - (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).DistanceX * Common.CommonAtt.Scale) + SendTrackWidth
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Height = ScaledTrackWidth
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Width = (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).Length * Common.CommonAtt.Scale) - (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).DistanceY * Common.CommonAtt.Scale)
                        If TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr Is Nothing Then NotsInanArray = -1 Else NotsInanArray = TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr.Length - 1
                        If TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr IsNot Nothing Then ReDim GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(NotsInanArray)
                        For CurrNots = 0 To NotsInanArray
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(CurrNots).NotRect.X = CSng(PlateRight - (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr(CurrNots).Ends * Common.CommonAtt.Scale))
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(CurrNots).NotRect.Y = GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Y
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(CurrNots).NotRect.Width = CSng((TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr(CurrNots).Ends - TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr(CurrNots).Start) * Common.CommonAtt.Scale)
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(CurrNots).NotRect.Height = CSng(ScaledTrackWidth)
                        Next
                        ' The strip is right-anchored here, so the flags are False.
                        Call VertTransDefects(False, False, Row, Plate, CurrTrans)
                    Else
                        ' The mirrored scan for a right-hand reference comes back to the left
                        ' edge, so the flags below are True.
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.X = PlateLeft + (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).DistanceY * Common.CommonAtt.Scale)
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Y = PlateBottom - ScaledTrackWidth - (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).DistanceX * Common.CommonAtt.Scale) + SendTrackWidth
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Height = ScaledTrackWidth
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Width = (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).Length * Common.CommonAtt.Scale) - (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).DistanceY * Common.CommonAtt.Scale)
                        If TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr Is Nothing Then NotsInanArray = -1 Else NotsInanArray = TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr.Length - 1
                        If TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr IsNot Nothing Then ReDim GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(NotsInanArray)
                        For CurrNots = 0 To NotsInanArray
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(CurrNots).NotRect.X = CSng(PlateLeft + (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr(CurrNots).Start * Common.CommonAtt.Scale))
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(CurrNots).NotRect.Y = GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Y
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(CurrNots).NotRect.Width = CSng((TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr(CurrNots).Ends - TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr(CurrNots).Start) * Common.CommonAtt.Scale)
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(CurrNots).NotRect.Height = CSng(ScaledTrackWidth)
                        Next
                        Call VertTransDefects(True, True, Row, Plate, CurrTrans)
                    End If
                Next
            ' From the top-right corner, SAME scans use the right anchor, and Y is measured down
            ' from PlateTop instead of up from PlateBottom.
            Case "TR"
                For CurrTrans = 0 To ts - 1
                    ScanDirection = TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).ScanDirection
                    If ScanDirection = "" Or ScanDirection = Nothing Then
                        ScanDirection = "SAME"
                    End If
                    If ScanDirection.ToUpper = "SAME" Then
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.X = PlateRight - (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).Length * Common.CommonAtt.Scale)
                        ' This is the top-corner Y, which subtracts SendTrackWidth without
                        ' ScaledTrackWidth. For example, PlateTop 100, DistanceX 20, Scale 2 and
                        ' SendTrackWidth 8 give 100 + 40 - 8 = 132.
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Y = PlateTop + (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).DistanceX * Common.CommonAtt.Scale) - SendTrackWidth
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Height = ScaledTrackWidth
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Width = (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).Length * Common.CommonAtt.Scale) - (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).DistanceY * Common.CommonAtt.Scale)
                        If TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr Is Nothing Then NotsInanArray = -1 Else NotsInanArray = TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr.Length - 1
                        If TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr IsNot Nothing Then ReDim GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(NotsInanArray)
                        For RecNots = 0 To NotsInanArray
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(RecNots).NotRect.X = CSng(PlateRight - (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr(RecNots).Ends * Common.CommonAtt.Scale))
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(RecNots).NotRect.Y = GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Y
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(RecNots).NotRect.Width = CSng((TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr(RecNots).Ends - TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr(RecNots).Start) * Common.CommonAtt.Scale)
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(RecNots).NotRect.Height = CSng(ScaledTrackWidth)
                        Next
                        ' The strip is right-anchored, so the flags are False.
                        Call VertTransDefects(False, False, Row, Plate, CurrTrans)
                    Else
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.X = PlateLeft + (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).DistanceY * Common.CommonAtt.Scale)
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Y = PlateTop + (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).DistanceX * Common.CommonAtt.Scale) - SendTrackWidth
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Height = ScaledTrackWidth
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Width = (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).Length * Common.CommonAtt.Scale) - (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).DistanceY * Common.CommonAtt.Scale)
                        If TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr Is Nothing Then NotsInanArray = -1 Else NotsInanArray = TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr.Length - 1
                        If TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr IsNot Nothing Then ReDim GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(NotsInanArray)
                        For CurrNots = 0 To NotsInanArray
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(CurrNots).NotRect.X = CSng(PlateLeft + (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr(CurrNots).Start * Common.CommonAtt.Scale))
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(CurrNots).NotRect.Y = GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Y
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(CurrNots).NotRect.Width = CSng((TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr(CurrNots).Ends - TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr(CurrNots).Start) * Common.CommonAtt.Scale)
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(CurrNots).NotRect.Height = CSng(ScaledTrackWidth)
                        Next
                        Call VertTransDefects(True, True, Row, Plate, CurrTrans)
                    End If
                Next
            ' From the top-left corner, SAME scans use the left anchor, and Y is measured down
            ' from PlateTop as in TR.
            Case "TL"
                For CurrTrans = 0 To ts - 1
                    ScanDirection = TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).ScanDirection
                    If ScanDirection = "" Or ScanDirection = Nothing Then
                        ScanDirection = "SAME"
                    End If
                    If ScanDirection.ToUpper = "SAME" Then
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.X = PlateLeft + (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).DistanceY * Common.CommonAtt.Scale)
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Y = PlateTop + (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).DistanceX * Common.CommonAtt.Scale) - SendTrackWidth
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Height = ScaledTrackWidth
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Width = (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).Length * Common.CommonAtt.Scale) - (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).DistanceY * Common.CommonAtt.Scale)
                        If TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr Is Nothing Then NotsInanArray = -1 Else NotsInanArray = TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr.Length - 1
                        If TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr IsNot Nothing Then ReDim GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(NotsInanArray)
                        For CurrNots = 0 To NotsInanArray
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(CurrNots).NotRect.X = CSng(PlateLeft + (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr(CurrNots).Start * Common.CommonAtt.Scale))
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(CurrNots).NotRect.Y = GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Y
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(CurrNots).NotRect.Width = CSng(((TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr(CurrNots).Ends - TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr(CurrNots).Start) * Common.CommonAtt.Scale))
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(CurrNots).NotRect.Height = CSng(ScaledTrackWidth)
                        Next
                        ' The strip is left-anchored, so the flags are True.
                        Call VertTransDefects(True, True, Row, Plate, CurrTrans)
                    Else
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.X = PlateRight - (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).Length * Common.CommonAtt.Scale)
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Y = PlateTop + (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).DistanceX * Common.CommonAtt.Scale) - SendTrackWidth
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Height = ScaledTrackWidth
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Width = (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).Length * Common.CommonAtt.Scale) - (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).DistanceY * Common.CommonAtt.Scale)
                        If TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr Is Nothing Then NotsInanArray = -1 Else NotsInanArray = TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr.Length - 1
                        If TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr IsNot Nothing Then ReDim GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(NotsInanArray)
                        For CurrNots = 0 To NotsInanArray
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(CurrNots).NotRect.X = CSng(PlateRight - (TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr(CurrNots).Ends * Common.CommonAtt.Scale))
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(CurrNots).NotRect.Y = GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).TransRect.Y
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(CurrNots).NotRect.Width = CSng(((TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr(CurrNots).Ends - TankData.Tank.Row(Row).Plates(Plate).Transverse(CurrTrans).NotsArr(CurrNots).Start) * Common.CommonAtt.Scale))
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(CurrTrans).NotArr(CurrNots).NotRect.Height = CSng(ScaledTrackWidth)
                        Next
                        Call VertTransDefects(False, False, Row, Plate, CurrTrans)
                    End If
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Captures the control's bounds as the drawing canvas and marks it ready. TotalRowLength
    ''' returns 0 until this has run.
    ''' </summary>
    Public Sub Initialize(ByVal Ctrl As Control)
        CanvasWidth = 0
        CanvasHeight = 0
        CanvasLeft = 0
        CanvasRight = 0
        CanvasTop = 0
        CanvasBottom = 0
        CanvasXCentre = 0
        CanvasYCentre = 0
        ' The bounds come from the control's Left, Top, Right and Bottom. These are in its
        ' parent's coordinates, while Width and Height are its own size.
        CanvasWidth = Ctrl.Width
        CanvasHeight = Ctrl.Height
        CanvasLeft = Ctrl.Left
        CanvasRight = Ctrl.Right
        CanvasTop = Ctrl.Top
        CanvasBottom = Ctrl.Bottom
        ' Integer division gives half the span relative to the control, not an absolute position.
        ' For example, Left 10 and Right 211 give 201 \ 2 = 100.
        CanvasXCentre = ((CanvasRight - CanvasLeft) \ 2)
        CanvasYCentre = ((CanvasBottom - CanvasTop) \ 2)
        IsCanvasInit = True
    End Sub

    ''' <summary>
    ''' Returns the zero-based index of the middle row and stores a row number in CentreRow. If Row
    ''' is Nothing, it returns 0 without changing CentreRow. Any exception is swallowed, so the
    ''' function then also returns 0.
    ''' </summary>
    Public Function FindCentreRow() As Integer
        Dim ScanCount As Double
        Try
            If TankData.Tank.Row Is Nothing Then
                FindCentreRow = 0
                Exit Function
            End If
            ScanCount = TankData.Tank.Row.Length
            ' A non-zero remainder means an odd row count. Under Option Strict Off, the Double is
            ' converted to True when it is non-zero (for 3 rows IEEERemainder gives -1).
            If System.Math.IEEERemainder(ScanCount, 2) Then
                ' For an odd count, n/2 + 0.5 is a whole number, so CInt does no rounding. With 5
                ' rows, CentreRow is 3 and the returned index is 2, the true middle.
                CentreRow = CInt((ScanCount / 2) + 0.5)
                FindCentreRow = CentreRow - 1
            Else
                ' For an even count, both values equal n/2. With 4 rows this is 2, the upper of
                ' the two middle indexes. An empty array also lands here and gives 0.
                CentreRow = CInt(ScanCount / 2)
                FindCentreRow = CentreRow
            End If
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Computes the pixels-per-unit factor that fits MaxLength into the control's smaller side. It
    ''' stores the factor in Common.CommonAtt.Scale for every later placement, and returns it.
    ''' </summary>
    Public Function SetScale(ByVal ctrl As Control, ByVal MaxLength As Double, ByVal OverRideZoom As Boolean) As Double
        ' A zero length exits before any division, returning 0 and leaving the shared Scale as it
        ' was.
        If MaxLength = 0 Then Exit Function
        ' OverRideZoom uses a fixed 0.9 margin in place of the user's ZoomFactor. For example, an
        ' 800 by 600 control with MaxLength 3000 gives 600 / 3000 * 0.9 = 0.18.
        If OverRideZoom Then
            ' Whichever side is smaller limits the scale, so the longest length fits in both
            ' directions. Equal sides take the Height branch, which gives the same value.
            If ctrl.Width < ctrl.Height Then
                XScale = (ctrl.Width / MaxLength) * 0.9
            Else
                XScale = (ctrl.Height / MaxLength) * 0.9
            End If
        Else
            If ctrl.Width < ctrl.Height Then
                XScale = (ctrl.Width / MaxLength) * Common.CommonAtt.ZoomFactor
            Else
                XScale = (ctrl.Height / MaxLength) * Common.CommonAtt.ZoomFactor
            End If
        End If
        ' MaxLength is recorded as passed, alongside the factor derived from it.
        Common.CommonAtt.ScaledTotalMaxLength = MaxLength
        Common.CommonAtt.Scale = XScale
        SetScale = XScale
    End Function

    ''' <summary>
    ''' Stores half of the given width in CentreX. For example, 1200 gives 600.
    ''' </summary>
    Public Sub FindCentreX(ByVal MaximumWidth As Double)
        CentreX = MaximumWidth / 2
    End Sub

    ''' <summary>
    ''' Sums the along-row size of every plate in the given row, using PlateLength for plates marked
    ''' H and PlateWidth for all others. For example, an H plate of length 1000 and another plate of
    ''' width 800 give 1800.
    ''' </summary>
    Public Function TotalRowLength(ByVal LogicRow As Integer) As Double
        Dim ScanCount As Integer
        Dim TotLength As Double
        Dim i As Integer
        ' Returns 0 until Initialize has run on a control.
        If IsCanvasInit = False Then Exit Function
        Try
            ' A row with no plates returns 0. An out-of-range LogicRow raises an exception that
            ' the outer Catch swallows, which also returns 0.
            If TankData.Tank.Row(LogicRow).Plates Is Nothing Then Exit Function
            ' If reading the plate count fails, ScanCount stays 0 and the loop is skipped.
            Try
                ScanCount = TankData.Tank.Row(LogicRow).Plates.Length
            Catch ex As Exception
            End Try
            For i = 0 To ScanCount - 1
                If TankData.Tank.Row(LogicRow).Plates(i).PlateOrientation = "H" Then
                    TotLength = TotLength + TankData.Tank.Row(LogicRow).Plates(i).PlateLength
                Else
                    TotLength = TotLength + TankData.Tank.Row(LogicRow).Plates(i).PlateWidth
                End If
            Next i
            ' The total is only assigned after the loop finishes, so an exception partway through
            ' returns 0 rather than a partial sum.
            TotalRowLength = TotLength
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Fills a new RegionCoordinates with the control's size and edges. Its centre is absolute in
    ''' the parent's coordinates, unlike CanvasXCentre and CanvasYCentre, which are relative to the
    ''' control.
    ''' </summary>
    Public Sub FillCoorStruct(ByVal ctrl As Control)
        Dim Cst As New RegionCoordinates
        ' Adds Left to half the width. For example, Left 10 and Width 200 give CentreX = 110.
        Cst.Coor.CentreX = (ctrl.Width / 2) + ctrl.Left
        Cst.Coor.CentreY = (ctrl.Height / 2) + ctrl.Top
        Cst.Coor.CtrlLeft = ctrl.Left
        Cst.Coor.CtrlHeight = ctrl.Height
        Cst.Coor.CtrlBottom = ctrl.Bottom
        Cst.Coor.CtrlRight = ctrl.Right
        Cst.Coor.CtrlTop = ctrl.Top
        Cst.Coor.CtrlWidth = ctrl.Width
    End Sub

    ''' <summary>
    ''' Shows a critical message box that names the failing function in both the text and the title.
    ''' For example, passing SetScale shows "Error Occured in SetScale" under the title "SetScale
    ''' Function Error".
    ''' </summary>
    Private Sub ErrorMessage(ByVal Str As String)
        MsgBox("Error Occured in " & Str, MsgBoxStyle.Critical, Str & " Function Error")
    End Sub
End Class
