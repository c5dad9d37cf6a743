' Converts one plate's defect records from the shared TankData model into rectangles in the shared
' SinglePlateStruct.PlateCoor layout, and separately paints a small "0" marker onto a PictureBox.
' The fill routine reads the plate's orientation, datum corner and scan method, turns the datum
' one corner for vertical plates, then walks every track: it resizes the track's Defects array and
' places each defect by distance (horizontal) and channel (vertical) against the track and plate
' bounds. PlateCoor's track rectangles, PlateDimens, Scale, DefectLength and DefectWidth must
' already be filled before it runs, and its results stay in that shared structure. The marker
' routine shares no state with it.
Imports System.Drawing.Imaging
Imports System.Security
Imports System.Drawing.Drawing2D

Partial Public Class DrawPlate
    Inherits FillGraphicData

    ''' <summary>
    ''' Works only through shared state: it reads TankData and CommonAtt and writes into
    ''' SinglePlateStruct.PlateCoor, whose Track array must already hold at least NoOfTRacks + 1
    ''' entries with their Rect set. Row and Plate come in 1-based; NoOfTRacks is the last track
    ''' index, not a count.
    ''' </summary>
    Private Sub FillDefectCoordinatesPRINT(ByVal Row As Integer, ByVal Plate As Integer, ByVal NoOfTRacks As Integer)
        Dim i, itrack, NoOfDefects, PlateLeft, PlateRight, PlateTop, PlateBottom As Integer
        Dim Channel, DefectTop As Integer
        Dim ActualDistance, DefectY As Double
        Dim SinglePlateCoor As SinglePlateStruct
        Dim Orientation, TankDatum, ScanDirection, ScanPattern As String
        Dim PenDefectDataWidthOffset, resolutionip, PlateHeight As Double

        ' Turn the 1-based Row and Plate into array indexes, so Row 1, Plate 3 reads
        ' Row(0).Plates(2). Passing 0 gives -1 and the next line throws.
        Row = Row - 1
        Plate = Plate - 1
        ' Only an orientation of exactly "V" changes the datum below; any other value keeps the
        ' stored corner.
        Orientation = TankData.Tank.Row(Row).Plates(Plate).PlateOrientation
        ' Upper-cased so the corner codes match the "BL", "BR", "TL" and "TR" cases below whatever
        ' case the plate stores.
        TankDatum = TankData.Tank.Row(Row).Plates(Plate).TankDatum.ToString
        TankDatum = TankDatum.ToUpper()
        ' Only the exact strings Fixed and Raster are handled below; for any other scan method the
        ' track's Defects array is still resized, but no entry in it is assigned.
        ScanPattern = TankData.Tank.Row(Row).Plates(Plate).ScanMethod.ToString
        ScanPattern.ToUpper()

        SinglePlateCoor = New SinglePlateStruct
        ' resolutionip stays 0 through the whole method, so the places that add or subtract it do
        ' not move any X value.
        PenDefectDataWidthOffset = 0.0# : resolutionip = 0.0#
        ' This applies to machines other than VS2 only. On VS2 PenDefectDataWidthOffset stays 0, so
        ' adding or subtracting it below changes nothing there.
        If TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset > 0 And CommonAtt.MachineUsed <> MachineType.VS2 Then
            ' Converts the floormap offset from millimetres into a number of channels. For
            ' example, a 30 mm offset with DefectWidthinMM_3D of 10 gives 3 channels.
            Dim DataWidthOffsetChannels As Double = (TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset / CommonAtt.DefectWidthinMM_3D) ' Offset between the guide rail and the edge of Floormap
            ' The offset is held as a negative pixel amount: 3 channels with DefectWidth 4 give
            ' -12. Bottom-based tops subtract it, which pushes defects 12 pixels down; top-based
            ' tops add it, which pulls them 12 pixels up.
            PenDefectDataWidthOffset -= DataWidthOffsetChannels * SinglePlateStruct.PlateCoor.DefectWidth
        End If
        ' For vertical plates, each corner moves to the next in the order BL, TL, TR, BR, BL, so
        ' the placement rules below use the rotated corner. A datum that is not one of the four
        ' codes is left as is and then matches no case below.
        If Orientation = "V" Then
            Select Case TankDatum
                Case "BL"
                    TankDatum = "TL"
                Case "BR"
                    TankDatum = "BL"
                Case "TR"
                    TankDatum = "BR"
                Case "TL"
                    TankDatum = "TR"
            End Select
        End If

        ' Inclusive loop, so NoOfTRacks = 5 processes tracks 0 through 5.
        For itrack = 0 To NoOfTRacks
            ' If the track does not exist or has no DefectArr, the exception is swallowed and the
            ' track is treated as having no defects.
            Try
                NoOfDefects = TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr.Length
            Catch ex As Exception
                NoOfDefects = 0
            End Try

            ' With zero defects the bound is -1, which gives an empty array. Preserve keeps the
            ' entries already there, and any extra old entries are dropped when the new count is
            ' smaller.
            ReDim Preserve SinglePlateStruct.PlateCoor.Track(itrack).Defects(NoOfDefects - 1)

            ' The vertical bounds (Top, Bottom) come from this track's own rectangle. The
            ' horizontal bounds are then taken from the whole plate's dimensions, so every track
            ' shares the same left and right edges.
            PlateBottom = SinglePlateStruct.PlateCoor.Track(itrack).Rect.Bottom
            PlateRight = SinglePlateStruct.PlateCoor.Track(itrack).Rect.Right
            PlateLeft = SinglePlateStruct.PlateCoor.Track(itrack).Rect.Left
            PlateTop = SinglePlateStruct.PlateCoor.Track(itrack).Rect.Top
            PlateRight = SinglePlateStruct.PlateCoor.PlateDimens.Right
            PlateLeft = SinglePlateStruct.PlateCoor.PlateDimens.Left

            ' Height of the track band. In the BL branches, Bottom - Height gives back the track
            ' top (for Top 100, Bottom 200 it is 100), so channels there count down from the top
            ' edge.
            PlateHeight = Math.Abs(PlateTop - PlateBottom)
            ' The datum corner selects which plate edge distance is measured from (left or right)
            ' and which track edge channel is counted from (top or bottom). Raster scans flip the
            ' rule on odd tracks.
            Select Case TankDatum
                Case "BR"
                    ' Fixed with a BR datum: distance runs leftwards from the plate's right edge,
                    ' and channels stack upward from the track bottom.
                    If ScanPattern = "Fixed" Then
                        For i = 0 To NoOfDefects - 1
                            ' Adds 7.5 and rounds with CInt, which rounds halves to the even
                            ' integer. Distance 10 gives 17.5, which becomes 18; Distance 11 gives
                            ' 18.5, which also becomes 18.
                            ActualDistance = CInt(TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Distance + (7.5)) 'Changed for sign bit ;illegal indexing and negative values...
                            Channel = TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Channel
                            ' Despite its name, DefectY is the horizontal pixel offset, used for X
                            ' below. With ActualDistance 18 and Scale 2 it is 36.
                            DefectY = ActualDistance * SinglePlateStruct.PlateCoor.Scale
                            SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Loss
                            SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Channel = Channel
                            ' The defect's left edge sits DefectY to the left of the plate's right
                            ' edge, so the cell extends rightwards from the scaled distance. Right
                            ' 500 and DefectY 36 give X 464.
                            SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.X = PlateRight - DefectY + resolutionip
                            ' VS2 and the other machines place the same channel one cell apart.
                            ' With Bottom 200, DefectWidth 4 and Channel 2, the VS2 top is 192
                            ' (cell 192–196) and the other top is 188 (cell 188–192). On the
                            ' other machines, channel 0 therefore sits just above the bottom edge.
                            If CommonAtt.MachineUsed = MachineType.VS2 Then
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Y = PlateBottom - (SinglePlateStruct.PlateCoor.DefectWidth * Channel) - PenDefectDataWidthOffset
                            Else
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Y = PlateBottom - (SinglePlateStruct.PlateCoor.DefectWidth * (Channel + 1)) - PenDefectDataWidthOffset
                            End If
                            ' Every defect cell is DefectLength wide along the distance axis and
                            ' DefectWidth tall, one channel high.
                            SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                            SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                        Next

                    ElseIf ScanPattern = "Raster" Then
                        ' IEEERemainder(n, 2) is 0 for even n and ±1 for odd n; for example, track
                        ' 3 gives -1. So this branch handles the odd tracks, whose scan runs the
                        ' opposite way.
                        If CInt(Math.IEEERemainder(Convert.ToDouble(itrack), 2)) <> 0 Then
                            For i = 0 To NoOfDefects - 1
                                ActualDistance = CInt(TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Distance + (7.5)) 'Changed for sign bit ;illegal indexing and negative values...
                                Channel = TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Channel
                                DefectY = ActualDistance * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Loss
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Channel = Channel
                                ' On odd raster tracks with a BR datum, distance is measured
                                ' rightwards from the plate's left edge, with no DefectLength
                                ' correction, while channels still stack from the bottom.
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.X = PlateLeft + DefectY
                                If CommonAtt.MachineUsed = MachineType.VS2 Then
                                    DefectTop = PlateBottom - (SinglePlateStruct.PlateCoor.DefectWidth * Channel) - PenDefectDataWidthOffset
                                Else
                                    DefectTop = PlateBottom - (SinglePlateStruct.PlateCoor.DefectWidth * (Channel + 1)) - PenDefectDataWidthOffset
                                End If
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Y = DefectTop
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                            Next
                        Else
                            ' Even raster tracks with a BR datum use the same placement as BR
                            ' Fixed.
                            For i = 0 To NoOfDefects - 1
                                ActualDistance = CInt(TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Distance + (7.5)) 'Changed for sign bit ;illegal indexing and negative values...
                                Channel = TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Channel
                                DefectY = ActualDistance * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Loss
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Channel = Channel
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.X = PlateRight - DefectY + resolutionip
                                If CommonAtt.MachineUsed = MachineType.VS2 Then
                                    DefectTop = PlateBottom - (SinglePlateStruct.PlateCoor.DefectWidth * Channel) - PenDefectDataWidthOffset
                                Else
                                    DefectTop = PlateBottom - (SinglePlateStruct.PlateCoor.DefectWidth * (Channel + 1)) - PenDefectDataWidthOffset
                                End If
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Y = DefectTop
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                            Next

                        End If

                    End If
                Case "BL"
                    If ScanPattern = "Fixed" Then
                        For i = 0 To NoOfDefects - 1
                            ActualDistance = CInt(TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Distance + (7.5)) 'Changed for sign bit ;illegal indexing and negative values...
                            Channel = TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Channel
                            DefectY = ActualDistance * SinglePlateStruct.PlateCoor.Scale
                            SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Loss
                            SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Channel = Channel
                            ' With a left datum, the cell ends at the scaled distance instead of
                            ' starting there. Left 50, DefectY 36 and DefectLength 6 give X 80, so
                            ' the cell spans 80 to 86.
                            SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.X = PlateLeft + DefectY - SinglePlateStruct.PlateCoor.DefectLength - resolutionip
                            ' Both branches give the same top, so all machines agree here
                            ' and channel 0 starts at the track top.
                            If CommonAtt.MachineUsed = MachineType.VS2 Then
                                ' Bottom - PlateHeight is the track top, so for Top 100, Bottom
                                ' 200, DefectWidth 4 and Channel 2 this gives 108. That matches
                                ' the non-VS2 TL rule.
                                DefectTop = PlateBottom - PlateHeight + (SinglePlateStruct.PlateCoor.DefectWidth * (Channel)) + PenDefectDataWidthOffset
                            Else
                                DefectTop = PlateBottom - PlateHeight + (SinglePlateStruct.PlateCoor.DefectWidth * (Channel)) + PenDefectDataWidthOffset
                            End If
                            SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Y = DefectTop
                            SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                            SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                        Next
                    ElseIf ScanPattern = "Raster" Then
                        ' Odd raster tracks with a BL datum are placed exactly as BR Fixed: from
                        ' the right edge, stacking up from the bottom.
                        If CInt(Math.IEEERemainder(Convert.ToDouble(itrack), 2)) <> 0 Then
                            For i = 0 To NoOfDefects - 1
                                ActualDistance = CInt(TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Distance + (7.5)) 'Changed for sign bit ;illegal indexing and negative values...
                                Channel = TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Channel
                                DefectY = ActualDistance * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Loss
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Channel = Channel
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.X = PlateRight - DefectY + resolutionip
                                If CommonAtt.MachineUsed = MachineType.VS2 Then
                                    DefectTop = PlateBottom - (SinglePlateStruct.PlateCoor.DefectWidth * Channel) - PenDefectDataWidthOffset
                                Else
                                    DefectTop = PlateBottom - (SinglePlateStruct.PlateCoor.DefectWidth * (Channel + 1)) - PenDefectDataWidthOffset
                                End If
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Y = DefectTop
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                            Next

                        Else
                            ' Even raster tracks with a BL datum use the same placement as BL
                            ' Fixed.
                            For i = 0 To NoOfDefects - 1
                                ActualDistance = CInt(TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Distance + (7.5)) 'Changed for sign bit ;illegal indexing and negative values...
                                Channel = TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Channel
                                DefectY = ActualDistance * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Loss
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Channel = Channel
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.X = PlateLeft + DefectY - SinglePlateStruct.PlateCoor.DefectLength - resolutionip
                                If CommonAtt.MachineUsed = MachineType.VS2 Then
                                    DefectTop = PlateBottom - PlateHeight + (SinglePlateStruct.PlateCoor.DefectWidth * (Channel)) + PenDefectDataWidthOffset
                                Else
                                    DefectTop = PlateBottom - PlateHeight + (SinglePlateStruct.PlateCoor.DefectWidth * (Channel)) + PenDefectDataWidthOffset
                                End If

                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Y = DefectTop
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                            Next
                        End If
                    End If
                Case "TL"
                    ' Fixed with a TL datum: the cell ends at the scaled distance from the left
                    ' edge, and channels count down from the track top.
                    If ScanPattern = "Fixed" Then
                        For i = 0 To NoOfDefects - 1
                            ActualDistance = CInt(TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Distance + (7.5)) 'Changed for sign bit ;illegal indexing and negative values...
                            Channel = TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Channel
                            DefectY = ActualDistance * SinglePlateStruct.PlateCoor.Scale
                            SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Loss
                            SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Channel = Channel
                            SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.X = PlateLeft + DefectY - SinglePlateStruct.PlateCoor.DefectLength - resolutionip
                            ' VS2 shifts by Channel - 1, so channel 1 lands at the track top,
                            ' while on other machines channel 0 does. With Top 100, DefectWidth 4
                            ' and Channel 2, the VS2 top is 104 and the other top is 108.
                            If CommonAtt.MachineUsed = MachineType.VS2 Then
                                ' For VS2, Channel 0 gives a top one DefectWidth above the track
                                ' top, so that cell starts outside the track band.
                                DefectTop = PlateTop + (SinglePlateStruct.PlateCoor.DefectWidth * (Channel - (1))) + PenDefectDataWidthOffset
                            Else
                                DefectTop = PlateTop + (SinglePlateStruct.PlateCoor.DefectWidth * Channel) + PenDefectDataWidthOffset
                            End If
                            SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Y = DefectTop
                            SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                            SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                        Next
                    ElseIf ScanPattern = "Raster" Then
                        ' Odd raster tracks with a TL datum are placed as BR Fixed: from the right
                        ' edge, stacking up from the bottom.
                        If CInt(Math.IEEERemainder(Convert.ToDouble(itrack), 2)) <> 0 Then
                            For i = 0 To NoOfDefects - 1
                                ActualDistance = CInt(TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Distance + (7.5)) 'Changed for sign bit ;illegal indexing and negative values...
                                Channel = TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Channel
                                DefectY = ActualDistance * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Loss
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Channel = Channel
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.X = PlateRight - DefectY + resolutionip
                                If CommonAtt.MachineUsed = MachineType.VS2 Then
                                    DefectTop = PlateBottom - (SinglePlateStruct.PlateCoor.DefectWidth * Channel) - PenDefectDataWidthOffset
                                Else
                                    DefectTop = PlateBottom - (SinglePlateStruct.PlateCoor.DefectWidth * (Channel + 1)) - PenDefectDataWidthOffset
                                End If

                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Y = DefectTop
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                            Next
                        Else
                            ' Even raster tracks with a TL datum use the same placement as TL
                            ' Fixed.
                            For i = 0 To NoOfDefects - 1
                                ActualDistance = CInt(TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Distance + (7.5)) 'Changed for sign bit ;illegal indexing and negative values...
                                Channel = TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Channel
                                DefectY = ActualDistance * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Loss
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Channel = Channel
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.X = PlateLeft + DefectY - SinglePlateStruct.PlateCoor.DefectLength - resolutionip
                                If CommonAtt.MachineUsed = MachineType.VS2 Then
                                    DefectTop = PlateTop + (SinglePlateStruct.PlateCoor.DefectWidth * (Channel - (1))) + PenDefectDataWidthOffset
                                Else
                                    DefectTop = PlateTop + (SinglePlateStruct.PlateCoor.DefectWidth * (Channel)) + PenDefectDataWidthOffset
                                End If

                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Y = DefectTop
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                            Next
                        End If
                    End If
                Case "TR"
                    ' Fixed with a TR datum uses exactly the BR Fixed rules: X from the right
                    ' edge, and Y counted up from the track bottom instead of down from the top.
                    If ScanPattern = "Fixed" Then
                        For i = 0 To NoOfDefects - 1
                            ActualDistance = CInt(TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Distance + (7.5)) 'Changed for sign bit ;illegal indexing and negative values...
                            Channel = TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Channel
                            DefectY = ActualDistance * SinglePlateStruct.PlateCoor.Scale
                            SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Loss
                            SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Channel = Channel
                            SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.X = PlateRight - DefectY + resolutionip
                            If CommonAtt.MachineUsed = MachineType.VS2 Then
                                DefectTop = PlateBottom - (SinglePlateStruct.PlateCoor.DefectWidth * Channel) - PenDefectDataWidthOffset
                            Else
                                DefectTop = PlateBottom - (SinglePlateStruct.PlateCoor.DefectWidth * (Channel + 1)) - PenDefectDataWidthOffset
                            End If
                            SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Y = DefectTop
                            SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                            SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                        Next
                    ElseIf ScanPattern = "Raster" Then
                        ' Odd raster tracks with a TR datum measure distance rightwards from the
                        ' left edge, with no DefectLength correction, and count channels down from
                        ' the track top.
                        If CInt(Math.IEEERemainder(Convert.ToDouble(itrack), 2)) <> 0 Then
                            For i = 0 To NoOfDefects - 1
                                ActualDistance = CInt(TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Distance + (7.5)) 'Changed for sign bit ;illegal indexing and negative values...
                                Channel = TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Channel
                                DefectY = ActualDistance * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Loss
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Channel = Channel
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.X = PlateLeft + DefectY
                                ' As in TL Fixed, VS2 uses Channel - 1 and the others Channel.
                                ' Top 100, DefectWidth 4 and Channel 2 give 104 for VS2 and 108
                                ' otherwise.
                                If CommonAtt.MachineUsed = MachineType.VS2 Then
                                    DefectTop = PlateTop + (SinglePlateStruct.PlateCoor.DefectWidth * (Channel - (1))) + PenDefectDataWidthOffset
                                Else
                                    DefectTop = PlateTop + (SinglePlateStruct.PlateCoor.DefectWidth * Channel) + PenDefectDataWidthOffset
                                End If
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Y = DefectTop
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                            Next
                        Else
                            ' Even raster tracks with a TR datum use the same placement as TR
                            ' Fixed, which is also the BR Fixed placement.
                            For i = 0 To NoOfDefects - 1
                                ActualDistance = CInt(TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Distance + (7.5)) 'Changed for sign bit ;illegal indexing and negative values...
                                Channel = TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Channel
                                DefectY = ActualDistance * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(itrack).DefectArr(i).Loss
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Channel = Channel
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.X = PlateRight - DefectY + resolutionip
                                If CommonAtt.MachineUsed = MachineType.VS2 Then
                                    DefectTop = PlateBottom - (SinglePlateStruct.PlateCoor.DefectWidth * Channel) - PenDefectDataWidthOffset
                                Else
                                    DefectTop = PlateBottom - (SinglePlateStruct.PlateCoor.DefectWidth * (Channel + 1)) - PenDefectDataWidthOffset
                                End If

                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Y = DefectTop
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(itrack).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                            Next
                        End If
                    End If
            End Select
        Next

        ' Forces a full garbage collection after all tracks are filled. This blocks the caller
        ' until it finishes and has no effect on the computed rectangles.
        GC.Collect()

    End Sub

    ''' <summary>
    ''' Draws a single "0" label in 6-point Arial at the PictureBox's top-left corner.
    ''' </summary>
    Public Sub DrawScaleIndicator(ByVal Pic As System.Windows.Forms.PictureBox)
        Dim Clearbitmap As Bitmap
        ' A new Bitmap is 32-bit ARGB with all pixels transparent, so when composited only the
        ' text covers what the control already shows. A zero width or height makes this
        ' constructor throw ArgumentException.
        Clearbitmap = New Bitmap(Pic.Width, Pic.Height)
        Dim g1 As Graphics = Graphics.FromImage(Clearbitmap)
        Dim f As Font = New System.Drawing.Font("Arial", 6)
        g1.DrawString("0", f, Brushes.Black, 0, 0)
        ' The font and the bitmap's Graphics are released before compositing; the bitmap itself
        ' stays alive until it has been drawn.
        g1.Dispose()
        f.Dispose()

        ' Paints directly onto the control's surface instead of setting Pic.Image, so the next
        ' repaint of the PictureBox can erase the label and the caller must draw it again.
        Dim g As Graphics = Pic.CreateGraphics
        g.DrawImage(Clearbitmap, 0, 0)
        g.Dispose()
        Clearbitmap.Dispose()

    End Sub
End Class
