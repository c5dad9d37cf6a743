Partial Public Class DrawPlate
    Inherits FillGraphicData

    ''' <summary>
    ''' Lays out one transverse's defects in screen coordinates for each start edge (TopSide) and
    ''' direction (ToRight). Row and Plate arrive 1-based; Trans is used 0-based throughout.
    ''' </summary>
    Private Sub VertTransDefects(TopSide As Boolean, ToRight As Boolean, Row As Integer, Plate As Integer, Trans As Integer)
        ' Any exception ends the method silently and empties this transverse's defect array, so no
        ' partly laid out defects are drawn.
        Try
            ' Row and Plate are still 1-based here, so this read must stay ahead of the decrement
            ' below.
            Dim DefArrLen As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr.Length
            ' One entry per source defect; an empty DefectArr gives an empty array and no loop
            ' runs.
            ReDim SinglePlateStruct.PlateCoor.Trans(Trans).Defects(DefArrLen - 1)

            Dim DefY1Offset As Double

            Dim Ybottom As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Bottom)
            ' CInt rounds the plate edges to whole pixels before defect offsets are added.
            Dim XLeft As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Left)
            Dim YTop As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Top)
            Dim Xright As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Right)
            ' From here on Row and Plate are 0-based indexes and must not be reduced again.
            Row = Row - 1
            Plate = Plate - 1
            Dim a As Integer
            Dim channel As Integer
            Dim Yscale As Double
            ' Screen height of the consumed channels, e.g. Scale 0.5 * 4 mm * 2 channels = 4.
            Dim width As Double = SinglePlateStruct.PlateCoor.Scale * Common.CommonAtt.DefectWidthinMM * Common.CommonAtt.NumberOfChannelsToConsume
            Dim OffsetHalpWidth As Double = width
            ' Applied only for a positive plate offset with a non-zero MachineUsed; otherwise
            ' OffsetHalpWidth keeps the full width.
            If (TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset > 0 And Common.CommonAtt.MachineUsed <> 0) Then
                Dim defctWidthOffset As Double = TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset / Common.CommonAtt.DefectWidthinMM_3D
                ' Shrinks the offset by the share of one 3D defect width that the plate offset
                ' takes. E.g. width 4, offset 6, DefectWidthinMM_3D 12: 4 - 0.5 * 4 = 2. An offset
                ' above DefectWidthinMM_3D makes it negative.
                OffsetHalpWidth = OffsetHalpWidth - (defctWidthOffset * width)
            End If
            If TopSide = True Then
                If ToRight = True Then
                    For a = 0 To DefArrLen - 1
                        Dim DistY As Integer = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(a).Distance
                        channel = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(a).Channel
                        Yscale = (DistY - TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY) * SinglePlateStruct.PlateCoor.Scale

                        '
                        'Defect Loss
                        '
                        SinglePlateStruct.PlateCoor.Trans(Trans).Defects(a).Loss = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(a).Loss
                        SinglePlateStruct.PlateCoor.Trans(Trans).Defects(a).Channel = channel
                        ' Yscale plus DistanceY * Scale equals Distance * Scale, so X is the
                        ' defect's distance from the plate's left edge. E.g. Scale 0.5, Distance
                        ' 200: XLeft + 100.
                        SinglePlateStruct.PlateCoor.Trans(Trans).Defects(a).Rect.X = CSng(XLeft + Yscale + TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY * SinglePlateStruct.PlateCoor.Scale)

                        ' Defect Y pos is the TopOfTrans + the defects Channel * the DefectWidth (so that the Y position is positioned
                        ' above the line drawn to denote the centre of the defect)
                        DefY1Offset = SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Top + (SinglePlateStruct.PlateCoor.DefectWidth * (channel - 1)) + OffsetHalpWidth
                        SinglePlateStruct.PlateCoor.Trans(Trans).Defects(a).Rect.Y = CSng(DefY1Offset)

                        ' Defect Width is the width of the defect graphic drawn on the screen in pixels
                        SinglePlateStruct.PlateCoor.Trans(Trans).Defects(a).Rect.Width = CSng(SinglePlateStruct.PlateCoor.DefectLength)

                        ' Defect Height is the height of the defect graphic drawn on the screen in pixels
                        SinglePlateStruct.PlateCoor.Trans(Trans).Defects(a).Rect.Height = CSng(SinglePlateStruct.PlateCoor.DefectWidth)
                    Next
                Else ' To left
                    For a = 0 To DefArrLen - 1
                        Dim DistY As Integer = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(a).Distance
                        channel = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(a).Channel
                        Yscale = (DistY - TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY) * SinglePlateStruct.PlateCoor.Scale

                        SinglePlateStruct.PlateCoor.Trans(Trans).Defects(a).Loss = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(a).Loss
                        SinglePlateStruct.PlateCoor.Trans(Trans).Defects(a).Channel = channel
                        ' Measured from the right edge instead; subtracting DefectLength puts the
                        ' rectangle's right side at the defect position.
                        SinglePlateStruct.PlateCoor.Trans(Trans).Defects(a).Rect.X = CSng(Xright - Yscale - SinglePlateStruct.PlateCoor.DefectLength _
                                - TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY * SinglePlateStruct.PlateCoor.Scale)

                        ' Defect Y pos is the TopOfTrans + the defects Channel * the DefectWidth (so that the Y position is positioned
                        ' above the line drawn to denote the centre of the defect)
                        DefY1Offset = SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Top + (SinglePlateStruct.PlateCoor.DefectWidth * channel) - OffsetHalpWidth
                        SinglePlateStruct.PlateCoor.Trans(Trans).Defects(a).Rect.Y = CSng(DefY1Offset)

                        ' Defect Width is the width of the defect graphic drawn on the screen in pixels
                        SinglePlateStruct.PlateCoor.Trans(Trans).Defects(a).Rect.Width = CSng(SinglePlateStruct.PlateCoor.DefectLength)

                        ' Defect Height is the height of the defect graphic drawn on the screen in pixels
                        SinglePlateStruct.PlateCoor.Trans(Trans).Defects(a).Rect.Height = CSng(SinglePlateStruct.PlateCoor.DefectWidth)
                    Next
                End If
            Else ' To the bottom of the plate
                If ToRight = True Then
                    For a = 0 To DefArrLen - 1
                        Dim DistY As Integer = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(a).Distance
                        channel = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(a).Channel
                        Yscale = (DistY - TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY) * SinglePlateStruct.PlateCoor.Scale

                        SinglePlateStruct.PlateCoor.Trans(Trans).Defects(a).Loss = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(a).Loss
                        SinglePlateStruct.PlateCoor.Trans(Trans).Defects(a).Channel = channel
                        SinglePlateStruct.PlateCoor.Trans(Trans).Defects(a).Rect.X = CSng(XLeft + Yscale + TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY * SinglePlateStruct.PlateCoor.Scale)

                        ' Defect Y pos is measured up from the BottomOfTrans
                        DefY1Offset = SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Bottom - (SinglePlateStruct.PlateCoor.DefectWidth * (17 - channel)) - OffsetHalpWidth
                        SinglePlateStruct.PlateCoor.Trans(Trans).Defects(a).Rect.Y = CSng(DefY1Offset)

                        ' Defect Width is the width of the defect graphic drawn on the screen in pixels
                        SinglePlateStruct.PlateCoor.Trans(Trans).Defects(a).Rect.Width = CSng(SinglePlateStruct.PlateCoor.DefectLength)

                        ' Defect Height is the height of the defect graphic drawn on the screen in pixels
                        SinglePlateStruct.PlateCoor.Trans(Trans).Defects(a).Rect.Height = CSng(SinglePlateStruct.PlateCoor.DefectWidth)
                    Next
                Else
                    For a = 0 To DefArrLen - 1
                        Dim DistY As Integer = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(a).Distance
                        channel = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(a).Channel
                        Yscale = (DistY - TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY) * SinglePlateStruct.PlateCoor.Scale

                        SinglePlateStruct.PlateCoor.Trans(Trans).Defects(a).Loss = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(a).Loss
                        SinglePlateStruct.PlateCoor.Trans(Trans).Defects(a).Channel = channel
                        SinglePlateStruct.PlateCoor.Trans(Trans).Defects(a).Rect.X = CSng(Xright - Yscale - SinglePlateStruct.PlateCoor.DefectLength _
                                - TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY * SinglePlateStruct.PlateCoor.Scale)

                        ' Defect Y pos is measured up from the BottomOfTrans
                        DefY1Offset = SinglePlateStruct.PlateCoor.Trans(Trans).Rect.Bottom - (SinglePlateStruct.PlateCoor.DefectWidth * channel) - OffsetHalpWidth
                        SinglePlateStruct.PlateCoor.Trans(Trans).Defects(a).Rect.Y = CSng(DefY1Offset)

                        ' Defect Width is the width of the defect graphic drawn on the screen in pixels
                        SinglePlateStruct.PlateCoor.Trans(Trans).Defects(a).Rect.Width = CSng(SinglePlateStruct.PlateCoor.DefectLength)

                        ' Defect Height is the height of the defect graphic drawn on the screen in pixels
                        SinglePlateStruct.PlateCoor.Trans(Trans).Defects(a).Rect.Height = CSng(SinglePlateStruct.PlateCoor.DefectWidth)
                    Next
                End If
            End If
        Catch ex As Exception
            If SinglePlateStruct.PlateCoor.Trans IsNot Nothing AndAlso Trans >= 0 AndAlso Trans < SinglePlateStruct.PlateCoor.Trans.Length Then
                ReDim SinglePlateStruct.PlateCoor.Trans(Trans).Defects(-1)
            End If
        End Try
    End Sub

End Class
