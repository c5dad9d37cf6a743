' Turns the recorded defects of one transverse scan into pixel rectangles for the floormap. Both
' methods read Distance, Channel and Loss from
' TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr and write a newly sized
' TransDefect array at the same Row, Plate and Trans indices of DrawData. TransDefects runs
' distance vertically and spreads channels across the scan. VertTransDefects swaps the axes, so
' distance runs horizontally and channels stack vertically. Every position is measured from
' TransRect or PlateRect edges and scaled by CommonAtt values, so those rectangles and settings
' must be filled before either method runs.
Imports System.Drawing.Drawing2D
Imports System.Math
Imports FloormapVS.Enums
Imports FloormapVS.Common
Imports FloormapVS.DrawStruct
Partial Public Class FillGraphicData
    '---------------------------Transverse Defects-------------------------------------
    Private Sub TransDefects(ByVal LeftSide As Boolean, ByVal ToTop As Boolean, ByVal Row As Integer, ByVal Plate As Integer, ByVal Trans As Integer)
        ' Builds the rectangles for a scan drawn upright. LeftSide picks which edge of TransRect
        ' the channel columns count from, and ToTop picks whether distance grows upward from
        ' Bottom or downward from Top. Loss and Channel are copied straight from the source
        ' defect. Only the rectangle geometry depends on the layout.
        Dim NumDefects As Integer
        Dim PosY As Double, PosX As Double
        Dim ChanNum As Integer, Loss As Integer, Dist As Integer, DefectID As Integer
        Dim AbsDefectLen As Double, DefectHeight As Double

        ' With no defect array the method returns without touching TransDefect, so any rectangles
        ' left from an earlier call stay in place.
        If TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr IsNot Nothing Then
            NumDefects = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr.Length
            ' The array is reallocated on every call, which discards earlier rectangles. For a
            ' zero-length DefectArr the bounds are 0 To -1, giving an empty array, so none of the
            ' loops below run.
            DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect = New Defects(0 To (NumDefects - 1)) {}
            Dim BotSide As Integer = DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransRect.Bottom
            Dim LeftSide0 As Integer = DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransRect.Left
            Dim TopSide As Integer = DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransRect.Top
            Dim RightSide As Integer = DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransRect.Right
            Dim i As Double
            Dim TempY As Double
            AbsDefectLen = CommonAtt.DefectLength    'defect height on UTscan is the width on FmViewer
            ' One defect rectangle spans several channels across. For example, a DefectWidth of 2
            ' with 3 channels to consume gives a band of 6 pixels.
            Dim DefectChanBand As Double = CommonAtt.DefectWidth * CommonAtt.NumberOfChannelsToConsume
            DefectHeight = CommonAtt.DefectWidth     'defect length in UTscan is the height on FmViewr
            Dim WidthOffset As Double = DefectChanBand
            ' The shift only applies when the plate carries a positive width offset and
            ' MachineUsed is non-zero. Otherwise WidthOffset stays one full band.
            If ((TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset > 0.0F) And CommonAtt.MachineUsed <> 0) Then
                ' The offset is expressed in units of DefectWidthinMM_3D, and that many bands are
                ' taken off. For example, an offset of 1.5 over 3 gives 0.5, so a band of 6 leaves
                ' WidthOffset at 6 − 3 = 3.
                Dim OffsetDegree As Double = TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset / Common.CommonAtt.DefectWidthinMM_3D
                WidthOffset = WidthOffset - (OffsetDegree * DefectChanBand)
            End If

            ' Four layouts follow. Channels count from Left when LeftSide is true and from Right
            ' otherwise. Distance is measured up from Bottom when ToTop is true and down from Top
            ' otherwise.
            If LeftSide Then
                If ToTop Then
                    ' Each source defect i fills TransDefect(i), so the output keeps the input
                    ' order and count.
                    For i = 0 To (NumDefects - 1)
                        Dist = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(i).Distance
                        ChanNum = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(i).Channel
                        Loss = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(i).Loss
                        ' Distance is made relative to the scan's own start (DistanceY) before
                        ' scaling. For example, Dist 120, DistanceY 20 and Scale 0.5 give TempY =
                        ' 50.
                        TempY = (Dist - TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY) * CommonAtt.Scale
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Loss = Loss
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Channel = ChanNum
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).DefectID = DefectID
                        ' Channel 1 starts at Left, and each further channel moves one
                        ' DefectHeight to the right, plus WidthOffset. For example, Left 100,
                        ' DefectHeight 2, channel 3 and WidthOffset 6 give X = 100 + 4 + 6 = 110.
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.X = DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransRect.Left + (DefectHeight * (ChanNum - 1)) + WidthOffset
                        ' Distance grows upward, so the rectangle's top edge sits TempY plus its
                        ' own height above Bottom. For example, Bottom 500, TempY 50 and
                        ' AbsDefectLen 4 give Y = 446.
                        PosY = DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransRect.Bottom - TempY - AbsDefectLen
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Y = PosY
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Width = DefectChanBand
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Height = AbsDefectLen

                        ' Both sizes are clamped to at least 1 so that tiny scale factors still
                        ' leave a visible rectangle.
                        If DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Width < 1 Then DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Width = 1
                        If DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Height < 1 Then DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Height = 1

                    Next
                Else    'Bottom Row
                    ' Left-side layout with distance measured downward from the top edge.
                    For i = 0 To (NumDefects - 1)
                        Dist = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(i).Distance
                        ChanNum = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(i).Channel
                        Loss = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(i).Loss
                        TempY = (Dist - TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY) * CommonAtt.Scale
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Loss = Loss
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Channel = ChanNum
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).DefectID = DefectID
                        ' The column position is the same as in the upward case, but WidthOffset
                        ' is subtracted here instead of added, which moves the band the other way.
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.X = DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransRect.Left + (DefectHeight * (ChanNum - 1)) - WidthOffset
                        ' The upper edge sits TempY below Top, so larger distances land lower on
                        ' the map.
                        PosY = DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransRect.Top + TempY
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Y = PosY
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Width = DefectChanBand
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Height = AbsDefectLen

                        If DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Width < 1 Then DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Width = 1
                        If DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Height < 1 Then DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Height = 1

                    Next
                End If
            ElseIf ToTop Then
                ' Right-side layout with distance measured upward: channels count leftward from
                ' Right, and no WidthOffset is applied in this branch.
                For i = 0 To (NumDefects - 1)
                    Dist = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(i).Distance
                    ChanNum = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(i).Channel
                    Loss = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(i).Loss
                    TempY = (Dist - TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY) * CommonAtt.Scale
                    DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Loss = Loss
                    DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Channel = ChanNum
                    DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).DefectID = DefectID
                    ' Channel N's rectangle starts N column widths left of Right. For example,
                    ' Right 300, DefectHeight 2 and channel 3 give X = 294, so channel 1 occupies
                    ' the strip just inside the right edge.
                    DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.X = DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransRect.Right - (DefectHeight * ChanNum)
                    ' Same vertical rule as the left-side upward case: Bottom minus the scaled
                    ' distance minus the rectangle height.
                    PosY = DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransRect.Bottom - TempY - AbsDefectLen
                    DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Y = PosY
                    DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Width = DefectChanBand
                    DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Height = AbsDefectLen

                    If DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Width < 1 Then DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Width = 1
                    If DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Height < 1 Then DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Height = 1
                Next
            Else    'Bottom Row
                ' Right-side layout with distance measured downward from Top.
                For i = 0 To (NumDefects - 1)
                    Dist = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(i).Distance
                    ChanNum = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(i).Channel
                    Loss = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(i).Loss
                    TempY = (Dist - TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY) * CommonAtt.Scale
                    DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Loss = Loss
                    DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Channel = ChanNum
                    DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).DefectID = DefectID
                    ' WidthOffset is subtracted on top of the right-edge column position. For
                    ' example, Right 300, DefectHeight 2, channel 3 and WidthOffset 3 give X =
                    ' 291.
                    DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.X = DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransRect.Right - (DefectHeight * ChanNum) - WidthOffset
                    ' Distance grows downward from the top, so the rectangle's upper edge sits
                    ' at the scanned position below Top.
                    PosY = DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransRect.Top + TempY
                    DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Y = PosY
                    DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Width = DefectChanBand
                    DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Height = AbsDefectLen
                    ' The clamp keeps each rectangle at least one pixel wide and high.
                    If DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Width < 1 Then DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Width = 1
                    If DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Height < 1 Then DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Height = 1
                Next
            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds the rectangles for a scan drawn sideways. Distance sets X and the channel sets Y, so
    ''' Width takes the defect length and Height takes the channel band. TopSide picks whether
    ''' channels count down from a top edge or up from a bottom edge. ToRight picks whether distance
    ''' grows rightward or leftward.
    ''' </summary>
    Private Sub VertTransDefects(ByVal TopSide As Boolean, ByVal ToRight As Boolean, ByVal Row As Integer, ByVal Plate As Integer, ByVal Trans As Integer)
        Dim NumDefects As Integer
        Dim PosX As Double, PosY As Double
        Dim ChanNum As Integer, Loss As Integer, Dist As Integer, DefectID As Integer
        Dim AbsDefectLen As Double, DefectWidth As Double
        Dim BotSide As Integer, LeftSide As Integer, TopSide0 As Integer, RightSide As Integer
        Dim i As Integer
        Dim TempX As Double
        If TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr IsNot Nothing Then
            NumDefects = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr.Length
            DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect = New Defects(0 To (NumDefects - 1)) {}
            ' Some branches below measure from these PlateRect edges while others read TransRect
            ' directly, so both rectangles must already be laid out.
            BotSide = DrawData.Row(Row).PlateArr(Plate).PlateRect.Bottom
            LeftSide = DrawData.Row(Row).PlateArr(Plate).PlateRect.Left
            TopSide0 = DrawData.Row(Row).PlateArr(Plate).PlateRect.Top
            RightSide = DrawData.Row(Row).PlateArr(Plate).PlateRect.Right
            AbsDefectLen = CommonAtt.DefectLength
            ' Here the multi-channel band becomes the rectangle height, because channels run
            ' vertically in this layout.
            DefectWidth = CommonAtt.DefectWidth * CommonAtt.NumberOfChannelsToConsume
            Dim PercentageOfChannelOffsetInPxs As Double = DefectWidth
            ' The vertical shift starts at zero and only turns negative when the offset condition
            ' below holds.
            Dim TotalHeightOffset As Double = 0.0F

            If ((TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset > 0.0F) And CommonAtt.MachineUsed <> 0) Then
                Dim OffsetDegree As Double = TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset / Common.CommonAtt.DefectWidthinMM_3D
                ' For example, an offset degree of 0.5 and a band of 6 give TotalHeightOffset =
                ' −3. Top-side layouts add it, moving rectangles up 3 pixels. Bottom-side layouts
                ' subtract it, moving them down 3 pixels.
                TotalHeightOffset = TotalHeightOffset - (OffsetDegree * DefectWidth)
            End If
            ' TotalWidthOffset stays 0.0 in this method, so adding or subtracting it leaves X
            ' unchanged.
            Dim TotalWidthOffset As Double = 0.0F
            If TopSide Then
                If ToRight Then
                    For i = 0 To (NumDefects - 1)
                        Dist = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(i).Distance
                        ChanNum = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(i).Channel
                        Loss = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(i).Loss
                        ' Despite the name DistanceY, the relative distance here becomes a
                        ' horizontal offset.
                        TempX = (Dist - TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY) * CommonAtt.Scale
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Loss = Loss
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Channel = ChanNum
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).DefectID = DefectID
                        ' The two DistanceY × Scale terms cancel, so X reduces to TransRect.Left +
                        ' TempX. For example, Left 100 and TempX 50 give X = 150.
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.X = (DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransRect.Left - (TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY * CommonAtt.Scale)) + TempX + (TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY * CommonAtt.Scale) + TotalWidthOffset
                        ' Channel 1 sits at TransRect.Top, and each further channel drops one
                        ' band. For example, Top 40, band 6 and channel 3 give Y = 40 + 12 +
                        ' TotalHeightOffset.
                        PosY = DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransRect.Top + (PercentageOfChannelOffsetInPxs * (ChanNum - 1)) + TotalHeightOffset
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Y = PosY
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Width = AbsDefectLen
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Height = DefectWidth

                        If DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Width < 1 Then DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Width = 1
                        If DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Height < 1 Then DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Height = 1

                    Next
                Else    'console on right
                    ' Distance runs leftward from the plate's right edge in this layout.
                    For i = 0 To (NumDefects - 1)
                        Dist = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(i).Distance
                        ChanNum = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(i).Channel
                        Loss = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(i).Loss
                        TempX = (Dist - TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY) * CommonAtt.Scale
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Loss = Loss
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Channel = ChanNum
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).DefectID = DefectID
                        ' TempX plus DistanceY × Scale equals Dist × Scale, so X is
                        ' PlateRect.Right − Dist × Scale − AbsDefectLen. For example, Right 800,
                        ' Dist 120, Scale 0.5 and length 4 give X = 736.
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.X = (RightSide - TempX - AbsDefectLen - (TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY * CommonAtt.Scale)) - TotalWidthOffset
                        ' This branch multiplies by ChanNum rather than ChanNum − 1, so channel 1
                        ' starts one band below PlateRect.Top.
                        PosY = TopSide0 + (PercentageOfChannelOffsetInPxs * (ChanNum)) + TotalHeightOffset
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Y = PosY
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Width = AbsDefectLen
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Height = DefectWidth
                        If DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Width < 1 Then DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Width = 1
                        If DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Height < 1 Then DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Height = 1
                    Next
                End If
            Else
                If ToRight Then
                    ' Bottom-side layout with distance growing rightward from the plate's left
                    ' edge.
                    For i = 0 To (NumDefects - 1)
                        Dist = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(i).Distance
                        ChanNum = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(i).Channel
                        Loss = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(i).Loss
                        TempX = (Dist - TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY) * CommonAtt.Scale
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Loss = Loss
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Channel = ChanNum
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).DefectID = DefectID
                        ' X works out to PlateRect.Left + Dist × Scale + AbsDefectLen, so the
                        ' rectangle starts one defect length past the scaled distance.
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.X = LeftSide + TempX + AbsDefectLen + (TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY * CommonAtt.Scale)
                        ' Channels are counted back from 17. For example, with a band of 6,
                        ' channel 1 gives Y = Bottom − 96 and channel 16 gives Y = Bottom − 6,
                        ' both before the height offset is removed.
                        PosY = BotSide - (PercentageOfChannelOffsetInPxs * (17 - ChanNum)) - TotalHeightOffset
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Y = PosY
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Width = AbsDefectLen
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Height = DefectWidth
                        If DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Width < 1 Then DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Width = 1
                        If DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Height < 1 Then DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Height = 1
                    Next
                Else
                    ' Bottom-side layout with distance growing leftward from the scan's right
                    ' edge.
                    For i = 0 To (NumDefects - 1)
                        Dist = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(i).Distance
                        ChanNum = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(i).Channel
                        Loss = TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DefectArr(i).Loss
                        TempX = (Dist - TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY) * CommonAtt.Scale
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Loss = Loss
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Channel = ChanNum
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).DefectID = DefectID
                        ' The DistanceY terms cancel, leaving TransRect.Right − TempX −
                        ' AbsDefectLen, so the rectangle's right edge sits TempX left of the
                        ' scan's right edge.
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.X = (DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransRect.Right + (TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY * CommonAtt.Scale)) - TempX - AbsDefectLen - (TankData.Tank.Row(Row).Plates(Plate).Transverse(Trans).DistanceY * CommonAtt.Scale)
                        ' Channel N's upper edge is N bands above TransRect.Bottom. For example,
                        ' Bottom 600, band 6 and channel 2 give Y = 588 − TotalHeightOffset.
                        PosY = DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransRect.Bottom - (PercentageOfChannelOffsetInPxs * ChanNum) - TotalHeightOffset
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Y = PosY
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Width = AbsDefectLen
                        DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Height = DefectWidth
                        ' As in the other layouts, both sizes are kept to at least one pixel.
                        If DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Width < 1 Then DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Width = 1
                        If DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Height < 1 Then DrawData.Row(Row).PlateArr(Plate).TransArr(Trans).TransDefect(i).Rect.Height = 1
                    Next
                End If
            End If
        End If
    End Sub

End Class
