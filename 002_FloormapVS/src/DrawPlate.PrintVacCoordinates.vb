' Computes the screen rectangles of one plate's vacuum boxes and stores them in
' SinglePlateStruct.PlateCoor.Vacs, one element per box. PrintCoorVac reads the plate's edges from
' PlateCoor.PlateDimens, its corner from PlateRef and its orientation from PlateOrient, so those
' fields need to describe the same plate that Row and Plate select in TankData. Each box becomes a
' strip vacThickness thick lying just outside one plate edge. Its position along that edge is
' measured from the corner named by PlateRef, using the box's X1/X2/Y1/Y2 after they pass through
' DistanceToVacValues. For a vertical plate while printing, each box's corner, side and axes are
' turned one quarter before the same placement rules are applied.
Imports Milabex

Partial Public Class DrawPlate
    Inherits FillGraphicData
    ''' <summary>
    ''' Row and Plate are 1-based indices into TankData.Tank.Row and its Plates, which is why every
    ''' lookup subtracts 1. isPrinting is an Integer compared against -1, the value True has when
    ''' converted to Integer. So CInt(True) selects the rotated layout, and any other value,
    ''' including 1, gives the unrotated one.
    ''' </summary>
    Public Sub PrintCoorVac(ByVal Row As Integer, ByVal Plate As Integer, ByVal isPrinting As Integer)

        ' Every exception is caught, for example an out-of-range Row or Plate, or a Vacuum
        ' that is Nothing (a plate without vacuum boxes, met on every redraw). Vacs is then
        ' left empty, so no old or partly filled rectangles remain.
        Try
            ' With no tank rows loaded this returns before the ReDim below, so Vacs keeps whatever
            ' a previous call left in it rather than being emptied as the Catch does.
            If TankData.Tank.Row Is Nothing Then Exit Sub

            ' Short dimension of every vacuum strip, in the same units as PlateDimens. It is also
            ' the offset that pushes top and left strips fully outside the plate, to PlateTop - 10
            ' and PlateLeft - 10.
            Dim vacThickness As Integer = 10
            ' This is an upper bound, not a count. A plate with 3 vacuum boxes gives 2. An empty
            ' Vacuum array gives -1, which makes the ReDim produce a zero-length array and the
            ' loop run zero times.
            Dim numOfVacs As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum.Length - 1
            ' ReDim without Preserve discards the previous call's rectangles, so each element
            ' starts at its default value and is filled only by the matching Case below. An
            ' element whose corner or side matches no Case keeps that default.
            ReDim SinglePlateStruct.PlateCoor.Vacs(numOfVacs)
            ' The four edges are read once into locals. Y grows downward here: top strips sit at
            ' PlateTop - vacThickness and bottom strips start at PlateBottom.
            Dim PlateTop As Integer = (SinglePlateStruct.PlateCoor.PlateDimens.Top)
            Dim PlateLeft As Integer = (SinglePlateStruct.PlateCoor.PlateDimens.Left)
            Dim PlateRight As Integer = (SinglePlateStruct.PlateCoor.PlateDimens.Right)
            Dim PlateBottom As Integer = (SinglePlateStruct.PlateCoor.PlateDimens.Bottom)
            With SinglePlateStruct.PlateCoor
                For iteration As Integer = 0 To numOfVacs
                    ' The corner is re-read from PlateRef on every pass because the rotated branch
                    ' overwrites this local. Carrying it over would turn the corner one more step
                    ' for each further box.
                    Dim reference As String = SinglePlateStruct.PlateCoor.PlateRef
                    ' Side numbering, as the placement below uses it: 1 is a strip above the top
                    ' edge, 2 is right of the right edge, 3 is below the bottom edge and 4 is left
                    ' of the left edge.
                    Dim vacSide As Integer = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Side)
                    ' The rotated layout applies only when the orientation is "V" and the caller
                    ' passes -1. In this branch corner and side turn one step, and the box's axes
                    ' swap roles: Y1/Y2 run along the top and bottom edges, and X1/X2 run along
                    ' the left and right edges.
                    If SinglePlateStruct.PlateCoor.PlateOrient = "V" And isPrinting = -1 Then
                        ' The corner turns one step: BL to TL, TL to TR, TR to BR and BR to BL. A
                        ' corner string outside these four stays as is and then matches no
                        ' placement Case.
                        Select Case reference
                            Case "BL"
                                reference = "TL"
                            Case "BR"
                                reference = "BL"
                            Case "TR"
                                reference = "BR"
                            Case "TL"
                                reference = "TR"
                        End Select
                        ' The side turns the same step: top to right, right to bottom, bottom to
                        ' left and left to top. Sides outside 1 to 4 pass through unchanged.
                        ' Example: PlateRef "BL" with side 1 becomes corner TL and side 2, so the
                        ' box is drawn on the right edge, measured down from the top.
                        Select Case vacSide
                            Case 1
                                vacSide = 2
                            Case 2
                                vacSide = 3
                            Case 3
                                vacSide = 4
                            Case 4
                                vacSide = 1
                        End Select
                        ' The turned corner picks the origin: the left or right edge for
                        ' horizontal strips, and the top or bottom edge for vertical strips.
                        Select Case reference
                            ' Bottom-left origin: horizontal strips run rightward from PlateLeft,
                            ' and vertical strips run upward from PlateBottom.
                            Case "BL"
                                Select Case vacSide
                                    Case 1
                                        ' The strip starts the converted Y1 right of the left
                                        ' edge, and its width is converted Y2 minus converted Y1.
                                        ' With converted values 30 and 90 this gives X = PlateLeft
                                        ' + 30 and width 60.
                                        .Vacs(iteration).Rect.X = PlateLeft + DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y1)
                                        .Vacs(iteration).Rect.Y = PlateTop - vacThickness
                                        .Vacs(iteration).Rect.Width = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y1)
                                        .Vacs(iteration).Rect.Height = vacThickness
                                    Case 2
                                        .Vacs(iteration).Rect.X = PlateRight
                                        ' Because the span is measured up from the bottom, the
                                        ' rectangle's top comes from the far end X2. With
                                        ' PlateBottom 300 and converted X1 = 20, X2 = 80, this
                                        ' gives Y = 220 and height 60, covering 220 to 280.
                                        .Vacs(iteration).Rect.Y = PlateBottom - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X2)
                                        .Vacs(iteration).Rect.Width = vacThickness
                                        .Vacs(iteration).Rect.Height = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X1)
                                    Case 3
                                        .Vacs(iteration).Rect.X = PlateLeft + DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y1)
                                        ' The bottom strip's top is PlateBottom, so it touches the
                                        ' lower edge from outside; its horizontal span is the same
                                        ' as the top strip's.
                                        .Vacs(iteration).Rect.Y = PlateBottom
                                        .Vacs(iteration).Rect.Width = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y1)
                                        .Vacs(iteration).Rect.Height = vacThickness
                                    Case 4
                                        ' The left strip is shifted left by the full thickness so
                                        ' that its right side touches PlateLeft; its vertical span
                                        ' is computed exactly as for side 2.
                                        .Vacs(iteration).Rect.X = PlateLeft - vacThickness
                                        .Vacs(iteration).Rect.Y = PlateBottom - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X2)
                                        .Vacs(iteration).Rect.Width = vacThickness
                                        .Vacs(iteration).Rect.Height = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X1)
                                End Select
                            ' Bottom-right origin: horizontal strips are measured leftward from
                            ' PlateRight. X therefore uses the far end Y2, and the strip ends at
                            ' PlateRight minus converted Y1.
                            Case "BR"
                                Select Case vacSide
                                    Case 1
                                        ' With PlateRight 500 and converted Y1 = 30, Y2 = 90, this
                                        ' gives X = 410 and width 60, covering 410 to 470, which
                                        ' is 30 to 90 in from the right edge.
                                        .Vacs(iteration).Rect.X = PlateRight - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y2)
                                        .Vacs(iteration).Rect.Y = PlateTop - vacThickness
                                        .Vacs(iteration).Rect.Width = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y1)
                                        .Vacs(iteration).Rect.Height = vacThickness
                                    Case 2
                                        ' At this corner vertical strips are measured up from the
                                        ' bottom exactly as for BL; only the horizontal direction
                                        ' differs.
                                        .Vacs(iteration).Rect.X = PlateRight
                                        .Vacs(iteration).Rect.Y = PlateBottom - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X2)
                                        .Vacs(iteration).Rect.Width = vacThickness
                                        .Vacs(iteration).Rect.Height = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X1)
                                    Case 3
                                        .Vacs(iteration).Rect.X = PlateRight - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y2)
                                        .Vacs(iteration).Rect.Y = PlateBottom
                                        .Vacs(iteration).Rect.Width = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y1)
                                        .Vacs(iteration).Rect.Height = vacThickness
                                    Case 4
                                        ' The left strip here uses the same bottom-measured span
                                        ' as the right strip. The corner changes only the
                                        ' horizontal origin of the top and bottom strips.
                                        .Vacs(iteration).Rect.X = PlateLeft - vacThickness
                                        .Vacs(iteration).Rect.Y = PlateBottom - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X2)
                                        .Vacs(iteration).Rect.Width = vacThickness
                                        .Vacs(iteration).Rect.Height = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X1)
                                End Select
                            ' Top-right origin: horizontal strips are measured leftward from
                            ' PlateRight as for BR, and vertical strips are measured downward from
                            ' PlateTop.
                            Case "TR"
                                Select Case vacSide
                                    Case 1
                                        .Vacs(iteration).Rect.X = PlateRight - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y2)
                                        .Vacs(iteration).Rect.Y = PlateTop - vacThickness
                                        .Vacs(iteration).Rect.Width = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y1)
                                        .Vacs(iteration).Rect.Height = vacThickness
                                    Case 2
                                        .Vacs(iteration).Rect.X = PlateRight
                                        ' Measuring down from the top lets the near end X1 give Y
                                        ' directly. With PlateTop 100 and converted X1 = 20, X2 =
                                        ' 80, this gives Y = 120 and height 60.
                                        .Vacs(iteration).Rect.Y = PlateTop + DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X1)
                                        .Vacs(iteration).Rect.Width = vacThickness
                                        .Vacs(iteration).Rect.Height = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X1)
                                    Case 3
                                        .Vacs(iteration).Rect.X = PlateRight - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y2)
                                        .Vacs(iteration).Rect.Y = PlateBottom
                                        .Vacs(iteration).Rect.Width = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y1)
                                        .Vacs(iteration).Rect.Height = vacThickness
                                    Case 4
                                        .Vacs(iteration).Rect.X = PlateLeft - vacThickness
                                        ' The left strip takes the same top-measured span as side
                                        ' 2 at this corner, placed vacThickness left of PlateLeft.
                                        .Vacs(iteration).Rect.Y = PlateTop + DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X1)
                                        .Vacs(iteration).Rect.Width = vacThickness
                                        .Vacs(iteration).Rect.Height = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X1)
                                End Select
                            ' Top-left origin: horizontal strips follow the BL rules and vertical
                            ' strips follow the TR rules, so both offsets are added to PlateLeft
                            ' and PlateTop.
                            Case "TL"
                                Select Case vacSide
                                    Case 1
                                        .Vacs(iteration).Rect.X = PlateLeft + DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y1)
                                        .Vacs(iteration).Rect.Y = PlateTop - vacThickness
                                        .Vacs(iteration).Rect.Width = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y1)
                                        .Vacs(iteration).Rect.Height = vacThickness
                                    Case 2
                                        .Vacs(iteration).Rect.X = PlateRight
                                        .Vacs(iteration).Rect.Y = PlateTop + DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X1)
                                        .Vacs(iteration).Rect.Width = vacThickness
                                        .Vacs(iteration).Rect.Height = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X1)
                                    Case 3
                                        .Vacs(iteration).Rect.X = PlateLeft + DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y1)
                                        .Vacs(iteration).Rect.Y = PlateBottom
                                        .Vacs(iteration).Rect.Width = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y1)
                                        .Vacs(iteration).Rect.Height = vacThickness
                                    Case 4
                                        .Vacs(iteration).Rect.X = PlateLeft - vacThickness
                                        .Vacs(iteration).Rect.Y = PlateTop + DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X1)
                                        .Vacs(iteration).Rect.Width = vacThickness
                                        .Vacs(iteration).Rect.Height = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X1)
                                End Select
                        End Select
                    Else
                        ' Unrotated layout, used whenever the orientation is not "V" or isPrinting
                        ' is not -1. It keeps the same corner rules but reads X1/X2 along the top
                        ' and bottom edges and Y1/Y2 along the left and right edges, and it uses
                        ' PlateRef and the side as stored.
                        Select Case reference
                            Case "BL"
                                Select Case vacSide
                                    Case 1
                                        ' The top strip from the bottom-left origin starts
                                        ' converted X1 right of PlateLeft and spans converted X2
                                        ' minus converted X1.
                                        .Vacs(iteration).Rect.X = PlateLeft + DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X1)
                                        .Vacs(iteration).Rect.Y = PlateTop - vacThickness
                                        .Vacs(iteration).Rect.Width = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X1)
                                        .Vacs(iteration).Rect.Height = vacThickness
                                    Case 2
                                        .Vacs(iteration).Rect.X = PlateRight
                                        ' The right strip is measured up from PlateBottom: its top
                                        ' is at PlateBottom minus converted Y2 and its height is
                                        ' converted Y2 minus converted Y1.
                                        .Vacs(iteration).Rect.Y = PlateBottom - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y2)
                                        .Vacs(iteration).Rect.Width = vacThickness
                                        .Vacs(iteration).Rect.Height = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y1)
                                    Case 3
                                        .Vacs(iteration).Rect.X = PlateLeft + DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X1)
                                        .Vacs(iteration).Rect.Y = PlateBottom
                                        .Vacs(iteration).Rect.Width = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X1)
                                        .Vacs(iteration).Rect.Height = vacThickness
                                    Case 4
                                        ' The left strip takes the same bottom-measured span as
                                        ' the right strip, and its right side sits on PlateLeft.
                                        .Vacs(iteration).Rect.X = PlateLeft - vacThickness
                                        .Vacs(iteration).Rect.Y = PlateBottom - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y2)
                                        .Vacs(iteration).Rect.Width = vacThickness
                                        .Vacs(iteration).Rect.Height = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y1)
                                End Select
                            ' Bottom-right origin: horizontal strips are measured leftward from
                            ' PlateRight with X2 as their left end, and vertical strips are
                            ' measured up from PlateBottom.
                            Case "BR"
                                Select Case vacSide
                                    Case 1
                                        .Vacs(iteration).Rect.X = PlateRight - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X2)
                                        .Vacs(iteration).Rect.Y = PlateTop - vacThickness
                                        .Vacs(iteration).Rect.Width = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X1)
                                        .Vacs(iteration).Rect.Height = vacThickness
                                    Case 2
                                        .Vacs(iteration).Rect.X = PlateRight
                                        .Vacs(iteration).Rect.Y = PlateBottom - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y2)
                                        .Vacs(iteration).Rect.Width = vacThickness
                                        .Vacs(iteration).Rect.Height = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y1)
                                    Case 3
                                        ' The bottom strip mirrors this corner's top strip; only Y
                                        ' differs, starting at PlateBottom so the strip sits just
                                        ' below the plate.
                                        .Vacs(iteration).Rect.X = PlateRight - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X2)
                                        .Vacs(iteration).Rect.Y = PlateBottom
                                        .Vacs(iteration).Rect.Width = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X1)
                                        .Vacs(iteration).Rect.Height = vacThickness
                                    Case 4
                                        .Vacs(iteration).Rect.X = PlateLeft - vacThickness
                                        .Vacs(iteration).Rect.Y = PlateBottom - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y2)
                                        .Vacs(iteration).Rect.Width = vacThickness
                                        .Vacs(iteration).Rect.Height = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y1)
                                End Select
                            ' Top-right origin: vertical strips are measured down from PlateTop
                            ' with Y1 as the top end, and horizontal strips are measured leftward
                            ' from PlateRight.
                            Case "TR"
                                Select Case vacSide
                                    Case 1
                                        .Vacs(iteration).Rect.X = PlateRight - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X2)
                                        .Vacs(iteration).Rect.Y = PlateTop - vacThickness
                                        .Vacs(iteration).Rect.Width = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X1)
                                        .Vacs(iteration).Rect.Height = vacThickness
                                    Case 2
                                        .Vacs(iteration).Rect.X = PlateRight
                                        ' With PlateTop 100 and converted Y1 = 15, Y2 = 45, this
                                        ' gives Y = 115 and height 30, covering 115 to 145 on the
                                        ' right of the plate.
                                        .Vacs(iteration).Rect.Y = PlateTop + DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y1)
                                        .Vacs(iteration).Rect.Width = vacThickness
                                        .Vacs(iteration).Rect.Height = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y1)
                                    Case 3
                                        ' The bottom strip uses the same leftward-measured span as
                                        ' the top strip at this corner, with its top on
                                        ' PlateBottom.
                                        .Vacs(iteration).Rect.X = PlateRight - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X2)
                                        .Vacs(iteration).Rect.Y = PlateBottom
                                        .Vacs(iteration).Rect.Width = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X1)
                                        .Vacs(iteration).Rect.Height = vacThickness
                                    Case 4
                                        .Vacs(iteration).Rect.X = PlateLeft - vacThickness
                                        .Vacs(iteration).Rect.Y = PlateTop + DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y1)
                                        .Vacs(iteration).Rect.Width = vacThickness
                                        .Vacs(iteration).Rect.Height = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y1)
                                End Select
                            ' Both directions are measured from the top-left corner, so the near
                            ' ends X1 and Y1 are added directly to PlateLeft and PlateTop.
                            Case "TL"
                                Select Case vacSide
                                    Case 1
                                        .Vacs(iteration).Rect.X = PlateLeft + DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X1)
                                        .Vacs(iteration).Rect.Y = PlateTop - vacThickness
                                        .Vacs(iteration).Rect.Width = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X1)
                                        .Vacs(iteration).Rect.Height = vacThickness
                                    Case 2
                                        .Vacs(iteration).Rect.X = PlateRight
                                        .Vacs(iteration).Rect.Y = PlateTop + DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y1)
                                        .Vacs(iteration).Rect.Width = vacThickness
                                        .Vacs(iteration).Rect.Height = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y1)
                                    Case 3
                                        ' The bottom strip at this corner starts converted X1
                                        ' right of PlateLeft, just as the top strip does, but with
                                        ' its top on PlateBottom.
                                        .Vacs(iteration).Rect.X = PlateLeft + DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X1)
                                        .Vacs(iteration).Rect.Y = PlateBottom
                                        .Vacs(iteration).Rect.Width = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).X1)
                                        .Vacs(iteration).Rect.Height = vacThickness
                                    Case 4
                                        ' The left strip's X is PlateLeft - vacThickness so that
                                        ' it lies outside the plate; Y is measured from the top as
                                        ' for side 2 at this corner.
                                        .Vacs(iteration).Rect.X = PlateLeft - vacThickness
                                        .Vacs(iteration).Rect.Y = PlateTop + DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y1)
                                        .Vacs(iteration).Rect.Width = vacThickness
                                        .Vacs(iteration).Rect.Height = DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y2) _
                                            - DistanceToVacValues(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(iteration).Y1)
                                End Select
                        End Select
                    End If
                Next
            End With
        Catch
            ' An upper bound of -1 gives a zero-length array rather than Nothing, so Vacs.Length
            ' is 0 after any failure.
            ReDim SinglePlateStruct.PlateCoor.Vacs(-1)
        End Try
    End Sub
End Class
