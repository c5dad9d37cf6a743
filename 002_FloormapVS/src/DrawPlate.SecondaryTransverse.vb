' Turns the secondary tank's transverse scan records for one plate into drawing rectangles held in
' PlateCoor.Trans. Each transverse gets a track rectangle, one Nots rectangle per NotsArr entry
' and one defect rectangle per DefectArr entry. SecondaryFillTransDefects uses the corner
' reference and the scan direction to choose the plate edges that positions are measured from. It
' fills the track and Nots rectangles, then calls SecondaryTransDefects for the same transverse
' index, which reads the track rectangle just written. Row and Plate index SecTank 1-based, the
' transverse index is 0-based, and every length is multiplied by PlateCoor.Scale before use.
Partial Public Class DrawPlate
    Inherits FillGraphicData

#Region "Secondary Fill Data"

    ''' <summary>
    ''' Rebuilds PlateCoor.Trans(Trans).Defects with one DefectWidth by DefectLength rectangle per
    ''' DefectArr entry of the given transverse. LeftSide chooses whether channels count from the
    ''' track's left or right edge. ToTop chooses whether distances grow upward from the track
    ''' bottom or downward from its top. The method reads PlateCoor.Trans(Trans).Rect, so that
    ''' rectangle must already be placed before it is called.
    ''' </summary>
    Private Sub SecondaryTransDefects(LeftSide As Boolean, ToTop As Boolean, Row As Integer, Plate As Integer, Trans As Integer)
        Dim NumOfDefects As Integer = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr.Length
        ' Replaces any earlier defects for this track; New Defect(N - 1) holds N elements, so an
        ' empty DefectArr gives an empty array and every loop below runs zero times.
        PlateCoor.Trans(Trans).Defects = New Defect(NumOfDefects - 1) {}
        Dim PlateBottom As Integer = CInt(PlateCoor.PlateDimens.Bottom)
        Dim PlateLeft As Integer = CInt(PlateCoor.PlateDimens.Left)
        Dim PlateTop As Integer = CInt(PlateCoor.PlateDimens.Top)
        Dim PlateRight As Integer = CInt(PlateCoor.PlateDimens.Right)
        Dim I As Integer
        ' All four branches fill Loss, Channel, width and height the same way and differ only in
        ' their X and Y formulas.
        If LeftSide Then
            If ToTop Then
                For I = 0 To NumOfDefects - 1
                    Dim intDist As Integer = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(I).Distance
                    Dim Channel As Integer = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(I).Channel
                    ' Distance is made relative to the transverse's DistanceY before scaling:
                    ' Distance 120, DistanceY 20 and Scale 0.5 give dblDist = 50.
                    Dim dblDist As Double = (intDist - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceY) * PlateCoor.Scale
                    PlateCoor.Trans(Trans).Defects(I).Loss = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(I).Loss
                    PlateCoor.Trans(Trans).Defects(I).Channel = Channel
                    ' Channel 1 starts at the track's left edge and each higher channel moves one
                    ' DefectWidth right, so Channel 3 with DefectWidth 4 gives X = Rect.Left + 8.
                    PlateCoor.Trans(Trans).Defects(I).Rect.X = PlateCoor.Trans(Trans).Rect.Left + PlateCoor.DefectWidth * (Channel - 1)
                    ' Subtracting DefectLength puts the cell's lower edge dblDist above
                    ' Rect.Bottom: Rect.Bottom 400, dblDist 50 and DefectLength 6 give Y = 344, a
                    ' cell from 344 to 350. CInt rounds to the nearest integer, sending halves to
                    ' the even value.
                    Dim intY As Integer = CInt(PlateCoor.Trans(Trans).Rect.Bottom - dblDist - PlateCoor.DefectLength)
                    PlateCoor.Trans(Trans).Defects(I).Rect.Y = intY
                    PlateCoor.Trans(Trans).Defects(I).Rect.Width = PlateCoor.DefectWidth
                    PlateCoor.Trans(Trans).Defects(I).Rect.Height = PlateCoor.DefectLength
                Next I
            Else
                For I = 0 To NumOfDefects - 1
                    Dim intDist As Integer = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(I).Distance
                    Dim Channel As Integer = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(I).Channel
                    Dim dblDist As Double = (intDist - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceY) * PlateCoor.Scale
                    PlateCoor.Trans(Trans).Defects(I).Loss = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(I).Loss
                    PlateCoor.Trans(Trans).Defects(I).Channel = Channel
                    PlateCoor.Trans(Trans).Defects(I).Rect.X = PlateCoor.Trans(Trans).Rect.Left + PlateCoor.DefectWidth * (Channel - 1)
                    ' Here distances grow downward, so the cell's upper edge sits dblDist below
                    ' Rect.Top: Rect.Top 100 and dblDist 50 give Y = 150.
                    Dim intY As Integer = CInt(PlateCoor.Trans(Trans).Rect.Top + dblDist)
                    PlateCoor.Trans(Trans).Defects(I).Rect.Y = intY
                    PlateCoor.Trans(Trans).Defects(I).Rect.Width = PlateCoor.DefectWidth
                    PlateCoor.Trans(Trans).Defects(I).Rect.Height = PlateCoor.DefectLength
                Next I
            End If
        Else
            If ToTop Then
                For I = 0 To NumOfDefects - 1
                    Dim intDist As Integer = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(I).Distance
                    Dim Channel As Integer = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(I).Channel
                    Dim dblDist As Double = (intDist - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceY) * PlateCoor.Scale
                    PlateCoor.Trans(Trans).Defects(I).Loss = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(I).Loss
                    PlateCoor.Trans(Trans).Defects(I).Channel = Channel
                    ' Channels are mirrored: Channel 1 ends at the track's right edge and each
                    ' higher channel moves one DefectWidth left, so Channel 3 with DefectWidth 4
                    ' gives X = Rect.Right - 12.
                    PlateCoor.Trans(Trans).Defects(I).Rect.X = PlateCoor.Trans(Trans).Rect.Right - PlateCoor.DefectWidth * Channel
                    ' Same upward placement from the track bottom as the left-side ToTop branch.
                    Dim intY As Integer = CInt(PlateCoor.Trans(Trans).Rect.Bottom - dblDist - PlateCoor.DefectLength)
                    PlateCoor.Trans(Trans).Defects(I).Rect.Y = intY
                    PlateCoor.Trans(Trans).Defects(I).Rect.Width = PlateCoor.DefectWidth
                    PlateCoor.Trans(Trans).Defects(I).Rect.Height = PlateCoor.DefectLength
                Next I
            Else
                For I = 0 To NumOfDefects - 1
                    Dim intDist As Integer = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(I).Distance
                    Dim Channel As Integer = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(I).Channel
                    Dim dblDist As Double = (intDist - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DistanceY) * PlateCoor.Scale
                    PlateCoor.Trans(Trans).Defects(I).Loss = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(I).Loss
                    PlateCoor.Trans(Trans).Defects(I).Channel = Channel
                    ' X counts back from the right edge by (16 - Channel) widths, so Channel 3
                    ' with DefectWidth 4 gives X = Rect.Right - 52.
                    PlateCoor.Trans(Trans).Defects(I).Rect.X = PlateCoor.Trans(Trans).Rect.Right - PlateCoor.DefectWidth * (16 - Channel)
                    ' Same downward placement from the track top as the left-side branch without
                    ' ToTop.
                    Dim intY As Integer = CInt(PlateCoor.Trans(Trans).Rect.Top + dblDist)
                    PlateCoor.Trans(Trans).Defects(I).Rect.Y = intY
                    PlateCoor.Trans(Trans).Defects(I).Rect.Width = PlateCoor.DefectWidth
                    PlateCoor.Trans(Trans).Defects(I).Rect.Height = PlateCoor.DefectLength
                Next I
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds PlateCoor.Trans for one plate. For each transverse it sets the track rectangle and
    ''' the Nots rectangles, then calls SecondaryTransDefects for that index. PlateReference is
    ''' upper-cased before matching. A value other than BL, BR, TR or TL matches no Case, so the
    ''' array keeps default elements and no defects are laid out. The four plate edges are already
    ''' in drawing units, and ScaledTrackwidth is the already-scaled track width.
    ''' </summary>
    Private Sub SecondaryFillTransDefects(Row As Integer, Plate As Integer, PlateLeft As Integer,
                                          PlateRight As Integer, PlateTop As Integer, PlateBottom As Integer,
                                          ScaledTrackwidth As Double, PlateReference As String)
        Dim NumTrans As Integer
        Dim LastNot As Integer
        NumTrans = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse.Length
        ' A fresh array drops the tracks of any earlier plate; an empty Transverse array gives an
        ' empty array and no iterations below.
        PlateCoor.Trans = New Trans(NumTrans - 1) {}
        Dim I As Integer
        Dim J As Integer
        Select Case PlateReference.ToUpper
            ' BL: each track's left edge lies DistanceX * Scale right of PlateLeft; a SAME scan is
            ' measured up from PlateBottom, any other scan down from PlateTop.
            Case "BL"
                For I = 0 To NumTrans - 1
                    ' ScanDirection is upper-cased before the test, so any text other than SAME in
                    ' any case takes the Else branch.
                    If SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).ScanDirection.ToUpper = "SAME" Then
                        PlateCoor.Trans(I).Rect.X = PlateLeft + SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceX * PlateCoor.Scale
                        ' Y is the upper edge at Length above the bottom, and the height below
                        ' puts the lower edge at DistanceY: Length 600, DistanceY 50 and Scale 0.5
                        ' give a rectangle from PlateBottom - 300 to PlateBottom - 25, height 275.
                        PlateCoor.Trans(I).Rect.Y = PlateBottom - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).Length * PlateCoor.Scale
                        PlateCoor.Trans(I).Rect.Height = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).Length * PlateCoor.Scale - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceY * PlateCoor.Scale
                        PlateCoor.Trans(I).Rect.Width = ScaledTrackwidth
                        ' This is an upper bound, not a count, so New Nots(LastNot) holds
                        ' NotsArr.Length elements. An empty NotsArr gives -1, which yields an
                        ' empty array and skips the loop.
                        LastNot = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr.Length - 1
                        PlateCoor.Trans(I).Nots = New Nots(LastNot) {}
                        For J = 0 To LastNot
                            ' Each Nots rectangle shares the track's X and width, so it lies in
                            ' the same column as the track.
                            PlateCoor.Trans(I).Nots(J).Rect.X = PlateCoor.Trans(I).Rect.X
                            ' Measured up from the plate bottom, the upper edge is at Ends and the
                            ' height Ends - Start puts the lower edge at Start: Start 100, Ends
                            ' 140 and Scale 0.5 give Y = PlateBottom - 70 and height 20.
                            PlateCoor.Trans(I).Nots(J).Rect.Y = PlateBottom - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(J).Ends * PlateCoor.Scale
                            PlateCoor.Trans(I).Nots(J).Rect.Width = ScaledTrackwidth
                            PlateCoor.Trans(I).Nots(J).Rect.Height = (SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(J).Ends - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(J).Start) * PlateCoor.Scale
                        Next
                        ' Bottom-measured tracks get bottom-up defect placement with channels from
                        ' the left edge; the call must follow the Rect assignments above because
                        ' it reads them.
                        SecondaryTransDefects(True, True, Row, Plate, I)
                    Else
                        PlateCoor.Trans(I).Rect.X = PlateLeft + SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceX * PlateCoor.Scale
                        ' Measured down from the plate top: the upper edge is DistanceY below
                        ' PlateTop, and with the same height the lower edge lands at PlateTop +
                        ' Length * Scale.
                        PlateCoor.Trans(I).Rect.Y = PlateTop + SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceY * PlateCoor.Scale
                        PlateCoor.Trans(I).Rect.Height = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).Length * PlateCoor.Scale - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceY * PlateCoor.Scale
                        PlateCoor.Trans(I).Rect.Width = ScaledTrackwidth
                        LastNot = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr.Length - 1
                        PlateCoor.Trans(I).Nots = New Nots(LastNot) {}
                        For J = 0 To LastNot
                            PlateCoor.Trans(I).Nots(J).Rect.X = PlateCoor.Trans(I).Rect.X
                            ' Down from the plate top the Nots rectangle runs from Start to Ends,
                            ' mirroring the SAME branch.
                            PlateCoor.Trans(I).Nots(J).Rect.Y = PlateTop + SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(J).Start * PlateCoor.Scale
                            PlateCoor.Trans(I).Nots(J).Rect.Width = ScaledTrackwidth
                            PlateCoor.Trans(I).Nots(J).Rect.Height = (SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(J).Ends - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(J).Start) * PlateCoor.Scale
                        Next
                        ' Top-measured tracks get top-down defect placement with X counted back
                        ' from the track's right edge.
                        SecondaryTransDefects(False, False, Row, Plate, I)
                    End If
                Next
            ' BR keeps the vertical rules of BL, but DistanceX is measured left from PlateRight
            ' and ScaledTrackwidth is subtracted, so the track's right edge lies DistanceX * Scale
            ' inside the plate edge.
            Case "BR"
                For I = 0 To NumTrans - 1
                    If SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).ScanDirection.ToUpper = "SAME" Then
                        ' PlateRight 800, DistanceX 40, Scale 0.5 and ScaledTrackwidth 10 give X =
                        ' 770, a track from 770 to 780.
                        PlateCoor.Trans(I).Rect.X = PlateRight - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceX * PlateCoor.Scale - ScaledTrackwidth
                        PlateCoor.Trans(I).Rect.Y = PlateBottom - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).Length * PlateCoor.Scale
                        PlateCoor.Trans(I).Rect.Height = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).Length * PlateCoor.Scale - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceY * PlateCoor.Scale
                        PlateCoor.Trans(I).Rect.Width = ScaledTrackwidth
                        LastNot = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr.Length - 1
                        PlateCoor.Trans(I).Nots = New Nots(LastNot) {}
                        For J = 0 To LastNot
                            PlateCoor.Trans(I).Nots(J).Rect.X = PlateCoor.Trans(I).Rect.X
                            PlateCoor.Trans(I).Nots(J).Rect.Y = PlateBottom - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(J).Ends * PlateCoor.Scale
                            PlateCoor.Trans(I).Nots(J).Rect.Width = ScaledTrackwidth
                            PlateCoor.Trans(I).Nots(J).Rect.Height = (SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(J).Ends - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(J).Start) * PlateCoor.Scale
                        Next
                        ' The defect flags follow the vertical measurement, not the corner:
                        ' bottom-measured here, so (True, True) as in BL.
                        SecondaryTransDefects(True, True, Row, Plate, I)
                    Else
                        ' Horizontal placement is the same as in the SAME branch; only the
                        ' vertical reference changes.
                        PlateCoor.Trans(I).Rect.X = PlateRight - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceX * PlateCoor.Scale - ScaledTrackwidth
                        PlateCoor.Trans(I).Rect.Y = PlateTop + SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceY * PlateCoor.Scale
                        PlateCoor.Trans(I).Rect.Height = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).Length * PlateCoor.Scale - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceY * PlateCoor.Scale
                        PlateCoor.Trans(I).Rect.Width = ScaledTrackwidth
                        LastNot = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr.Length - 1
                        PlateCoor.Trans(I).Nots = New Nots(LastNot) {}
                        For J = 0 To LastNot
                            PlateCoor.Trans(I).Nots(J).Rect.X = PlateCoor.Trans(I).Rect.X
                            PlateCoor.Trans(I).Nots(J).Rect.Y = PlateTop + SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(J).Start * PlateCoor.Scale
                            PlateCoor.Trans(I).Nots(J).Rect.Width = ScaledTrackwidth
                            PlateCoor.Trans(I).Nots(J).Rect.Height = (SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(J).Ends - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(J).Start) * PlateCoor.Scale
                        Next
                        ' Top-measured, so (False, False) as in the top-measured BL branch.
                        SecondaryTransDefects(False, False, Row, Plate, I)
                    End If
                Next
            ' TR places X as BR does, but reverses the vertical rule: a SAME scan is measured down
            ' from PlateTop and any other scan up from PlateBottom.
            Case "TR"
                For I = 0 To NumTrans - 1
                    If SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).ScanDirection.ToUpper = "SAME" Then
                        PlateCoor.Trans(I).Rect.X = PlateRight - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceX * PlateCoor.Scale - ScaledTrackwidth
                        ' Same top-down rectangle as the non-SAME branches of BL and BR.
                        PlateCoor.Trans(I).Rect.Y = PlateTop + SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceY * PlateCoor.Scale
                        PlateCoor.Trans(I).Rect.Height = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).Length * PlateCoor.Scale - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceY * PlateCoor.Scale
                        PlateCoor.Trans(I).Rect.Width = ScaledTrackwidth
                        LastNot = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr.Length - 1
                        PlateCoor.Trans(I).Nots = New Nots(LastNot) {}
                        For J = 0 To LastNot
                            PlateCoor.Trans(I).Nots(J).Rect.X = PlateCoor.Trans(I).Rect.X
                            PlateCoor.Trans(I).Nots(J).Rect.Y = PlateTop + SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(J).Start * PlateCoor.Scale
                            PlateCoor.Trans(I).Nots(J).Rect.Width = ScaledTrackwidth
                            PlateCoor.Trans(I).Nots(J).Rect.Height = (SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(J).Ends - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(J).Start) * PlateCoor.Scale
                        Next
                        ' Top-measured track, so the same (False, False) defect placement as the
                        ' other top-measured branches.
                        SecondaryTransDefects(False, False, Row, Plate, I)
                    Else
                        PlateCoor.Trans(I).Rect.X = PlateRight - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceX * PlateCoor.Scale - ScaledTrackwidth
                        ' Bottom-measured track, identical in Y and height to the SAME branches of
                        ' BL and BR.
                        PlateCoor.Trans(I).Rect.Y = PlateBottom - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).Length * PlateCoor.Scale
                        PlateCoor.Trans(I).Rect.Height = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).Length * PlateCoor.Scale - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceY * PlateCoor.Scale
                        PlateCoor.Trans(I).Rect.Width = ScaledTrackwidth
                        LastNot = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr.Length - 1
                        PlateCoor.Trans(I).Nots = New Nots(LastNot) {}
                        For J = 0 To LastNot
                            PlateCoor.Trans(I).Nots(J).Rect.X = PlateCoor.Trans(I).Rect.X
                            ' Upper edge at Ends above PlateBottom, lower edge at Start, as in the
                            ' other bottom-measured branches.
                            PlateCoor.Trans(I).Nots(J).Rect.Y = PlateBottom - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(J).Ends * PlateCoor.Scale
                            PlateCoor.Trans(I).Nots(J).Rect.Width = ScaledTrackwidth
                            PlateCoor.Trans(I).Nots(J).Rect.Height = (SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(J).Ends - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(J).Start) * PlateCoor.Scale
                        Next
                        ' Bottom-measured, so (True, True) defect placement.
                        SecondaryTransDefects(True, True, Row, Plate, I)
                    End If
                Next
            ' TL places X from PlateLeft as BL does, with the vertical rules of TR: SAME measured
            ' from the top, anything else from the bottom.
            Case "TL"
                For I = 0 To NumTrans - 1
                    If SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).ScanDirection.ToUpper = "SAME" Then
                        PlateCoor.Trans(I).Rect.X = PlateLeft + SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceX * PlateCoor.Scale
                        PlateCoor.Trans(I).Rect.Y = PlateTop + SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceY * PlateCoor.Scale
                        PlateCoor.Trans(I).Rect.Height = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).Length * PlateCoor.Scale - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceY * PlateCoor.Scale
                        PlateCoor.Trans(I).Rect.Width = ScaledTrackwidth
                        LastNot = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr.Length - 1
                        PlateCoor.Trans(I).Nots = New Nots(LastNot) {}
                        For J = 0 To LastNot
                            PlateCoor.Trans(I).Nots(J).Rect.X = PlateCoor.Trans(I).Rect.X
                            PlateCoor.Trans(I).Nots(J).Rect.Y = PlateTop + SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(J).Start * PlateCoor.Scale
                            PlateCoor.Trans(I).Nots(J).Rect.Width = ScaledTrackwidth
                            PlateCoor.Trans(I).Nots(J).Rect.Height = (SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(J).Ends - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(J).Start) * PlateCoor.Scale
                        Next
                        ' Top-measured track, so (False, False).
                        SecondaryTransDefects(False, False, Row, Plate, I)
                    Else
                        PlateCoor.Trans(I).Rect.X = PlateLeft + SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceX * PlateCoor.Scale
                        ' Bottom-measured: the rectangle runs from Length down to DistanceY above
                        ' PlateBottom.
                        PlateCoor.Trans(I).Rect.Y = PlateBottom - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).Length * PlateCoor.Scale
                        PlateCoor.Trans(I).Rect.Height = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).Length * PlateCoor.Scale - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).DistanceY * PlateCoor.Scale
                        PlateCoor.Trans(I).Rect.Width = ScaledTrackwidth
                        LastNot = SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr.Length - 1
                        PlateCoor.Trans(I).Nots = New Nots(LastNot) {}
                        For J = 0 To LastNot
                            PlateCoor.Trans(I).Nots(J).Rect.X = PlateCoor.Trans(I).Rect.X
                            PlateCoor.Trans(I).Nots(J).Rect.Y = PlateBottom - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(J).Ends * PlateCoor.Scale
                            PlateCoor.Trans(I).Nots(J).Rect.Width = ScaledTrackwidth
                            PlateCoor.Trans(I).Nots(J).Rect.Height = (SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(J).Ends - SecTank.Row(Row - 1).Plates(Plate - 1).Transverse(I).NotsArr(J).Start) * PlateCoor.Scale
                        Next
                        ' Bottom-measured track, so (True, True), completing the same flag rule
                        ' used by every corner.
                        SecondaryTransDefects(True, True, Row, Plate, I)
                    End If
                Next
        End Select
    End Sub

#End Region
End Class
