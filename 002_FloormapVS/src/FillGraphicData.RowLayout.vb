' Lays out every plate of the tank as a rectangle centred on the origin, ready for drawing.
' ZoomScroll sets the scale and the control extents, then places the centre row and works outward
' from it. Each row above is stacked onto the row beneath it through DirectlyBeneath, and each row
' below is hung from the row above it through DirectlyAbove. All results are written into
' GraphicsData.DrawData.Row(...).PlateArr from the sizes in TankData.Tank.Row, with
' RegionCoordinates.Coor.CentreX/CentreY and Common.CommonAtt.Scale used only to compare positions
' across rows. Because of that, a row can only be placed once its neighbour toward the centre row
' is filled. System.Math is imported for IEEERemainder.
Imports System.Math

Partial Public Class FillGraphicData

    ''' <summary>
    ''' Rebuilds the whole plate layout for Ctrl: it sets the scale from the annular inner diameter,
    ''' finds the horizontal centre, fills the centre row, then fills every row above and below it.
    ''' </summary>
    Public Function ZoomScroll(ByVal Ctrl As System.Windows.Forms.Control) As Double
        Dim i As Integer
        Dim BestX As Double
        Dim c As Integer
        Dim Coor As New RegionCoordinates

        'determines the scale, using the total max width
        SetScale(Ctrl, TankData.Tank.Annular.InnerDiameter, False)
        ' TankTop and TankSide hold the control's height and width only until they are replaced
        ' from RegionCoordinates.Coor a few steps later.
        GraphicsData.DrawData.TankTop = Ctrl.Height
        GraphicsData.DrawData.TankSide = Ctrl.Width
        FindCentreX(Common.CommonAtt.TotalMaxLength)

        'Assigns values to TankSide, TankBottom, and TankTop
        ModifyCoorStruct(Common.CommonAtt.Scale)
        ' TankTop gets the control's bottom and TankBottom its top; DirectlyBeneath falls back to
        ' the midpoint of these two values.
        GraphicsData.DrawData.TankTop = RegionCoordinates.Coor.CtrlBottom
        GraphicsData.DrawData.TankSide = RegionCoordinates.Coor.CtrlRight
        GraphicsData.DrawData.TankBottom = RegionCoordinates.Coor.CtrlTop

        Dim KeepTrackOfBottom As Double

        ' Every other row is positioned relative to this row, so it must be filled first.
        Dim RowToStartAt As Integer = FindCentreRow()
        FillCentreRow(RowToStartAt, Common.CommonAtt.ScrollOffsetX, Common.CommonAtt.ScrollOffsetY) 'This fills the centre row

        ' Rows above are filled from the one next to the centre up to row 0, because each is
        ' placed on top of row+1, which must already hold its rectangles.
        For c = 0 To RowToStartAt - 1 'This fills the rows that are above the centre row
            Try
                ' A row that throws is skipped and the loop goes on, but the next row up is still
                ' measured against whatever that row's PlateArr holds.
                FillAboveRow(RowToStartAt - 1 - c, Common.CommonAtt.ScrollOffsetX, Ctrl) 'start with the row above the center
            Catch ex As Exception
            End Try
        Next c
        'fill the rows below the center
        For c = RowToStartAt + 1 To TankData.Tank.Row.Length - 1
            ' Rows below go in increasing order, because each one reads the already filled row-1;
            ' FillBelowRow catches its own exceptions.
            FillBelowRow(c, Common.CommonAtt.ScrollOffsetX, Ctrl)
        Next c
    End Function
    ''' <summary>
    ''' Writes XScale back into Common.CommonAtt.Scale; ZoomScroll passes the current scale, so that
    ''' call leaves the shared value as it was.
    ''' </summary>
    Private Sub ModifyCoorStruct(ByVal XScale As Double)
        Dim Coor As New RegionCoordinates
        Common.CommonAtt.Scale = XScale
    End Sub
    ''' <summary>
    ''' Allocates one DrawData row entry per tank row, which discards any earlier layout; if the
    ''' tank has no rows, DrawData.Row is left as it was.
    ''' </summary>
    Private Sub DimensionalizeRowStruct()
        If TankData.Tank.Row IsNot Nothing Then
            ReDim GraphicsData.DrawData.Row(0 To TankData.Tank.Row.Length - 1)
        End If
    End Sub

    Private Function FindMaxDefect(ByVal Row As Integer, ByVal Plate As Integer) As Color
        Dim i As Integer
        For i = 0 To TankData.Tank.Row(Row).Plates(Plate).NoOfTracks - 1
        Next i
    End Function

    'Fills the row and plate array in the Origin(center) row's struct
    Public Sub FillCentreRow(ByVal CentreRow As Double, ByVal MouseOffsetX As Double, ByVal MouseOffsetY As Double)
        Dim Coor As New RegionCoordinates

        ' When the centre row has no plates nothing is written, and DrawData.Row(CentreRow) keeps
        ' its earlier PlateArr.
        If TankData.Tank.Row(CentreRow).Plates IsNot Nothing Then
            Dim RowLength As Double
            If GraphicsData.DrawData.Row IsNot Nothing Then
                Try
                    ' ReDim without Preserve gives fresh default rectangles, so any Y this method
                    ' does not set stays at 0; if sizing from the plate count throws, a single
                    ' slot is used instead.
                    ReDim GraphicsData.DrawData.Row(CentreRow).PlateArr(0 To TankData.Tank.Row(CentreRow).Plates.Length - 1)
                Catch ex As Exception
                    ReDim GraphicsData.DrawData.Row(CentreRow).PlateArr(0 To 0)
                End Try
            Else
                ' When DrawData.Row was never allocated, it is sized from the tank first and the
                ' centre row gets one slot, so only its first plate is placed in this call.
                DimensionalizeRowStruct()
                ReDim GraphicsData.DrawData.Row(CentreRow).PlateArr(0 To 0)
            End If

            'Finds total length of the row
            RowLength = TotalRowLength(CentreRow)
            'Starts filling the row, the first plate is has an X coor that is simply recentered to 0
            Try
                ' Starting at minus half the row length centres the row on x = 0; with a total of
                ' 3000 the first plate starts at -1500.
                GraphicsData.DrawData.Row(CentreRow).PlateArr(0).PlateRect.X = -(RowLength / 2)
                ' IEEERemainder rounds the quotient to even, so 5 rows give 1, 7 give -1 and 6
                ' give 0; a non-zero value means an odd row count.
                Dim OddRows As Long = CLng(IEEERemainder(TankData.Tank.Row.Length, 2))
                'Fills the first plate
                If TankData.Tank.Row(CentreRow).Plates(0).PlateOrientation = "H" Then
                    ' With an odd row count the centre row straddles y = 0; with an even count an
                    ' H plate keeps the Y of 0 from the ReDim, so its top lies on the axis.
                    If OddRows <> 0 Then
                        GraphicsData.DrawData.Row(CentreRow).PlateArr(0).PlateRect.Y = -(TankData.Tank.Row(CentreRow).Plates(0).PlateWidth / 2)
                    End If
                    GraphicsData.DrawData.Row(CentreRow).PlateArr(0).PlateRect.Width = TankData.Tank.Row(CentreRow).Plates(0).PlateLength
                    GraphicsData.DrawData.Row(CentreRow).PlateArr(0).PlateRect.Height = TankData.Tank.Row(CentreRow).Plates(0).PlateWidth
                ElseIf TankData.Tank.Row(CentreRow).Plates(0).PlateOrientation = "V" Then
                    ' For a V plate the vertical extent is PlateLength, because width and height
                    ' are swapped compared with H.
                    If OddRows <> 0 Then
                        GraphicsData.DrawData.Row(CentreRow).PlateArr(0).PlateRect.Y = -(TankData.Tank.Row(CentreRow).Plates(0).PlateLength / 2)
                    Else
                        GraphicsData.DrawData.Row(CentreRow).PlateArr(0).PlateRect.Y = 0
                    End If
                    GraphicsData.DrawData.Row(CentreRow).PlateArr(0).PlateRect.Width = TankData.Tank.Row(CentreRow).Plates(0).PlateWidth
                    GraphicsData.DrawData.Row(CentreRow).PlateArr(0).PlateRect.Height = TankData.Tank.Row(CentreRow).Plates(0).PlateLength
                End If

                'Sets the X position for the rest of the points
                For i As Integer = 1 To GraphicsData.DrawData.Row(CentreRow).PlateArr.Length - 1
                    Try
                        ' Each plate starts where the previous rectangle ends, so the plates abut;
                        ' for lengths 1000 and 1000 after -1500 the X values are -1500, -500 and
                        ' 500.
                        GraphicsData.DrawData.Row(CentreRow).PlateArr(i).PlateRect.X = GraphicsData.DrawData.Row(CentreRow).PlateArr(i - 1).PlateRect.X + GraphicsData.DrawData.Row(CentreRow).PlateArr(i - 1).PlateRect.Width
                        ' The orientation check is case-sensitive, so a value other than exactly
                        ' "H" or "V" leaves the rectangle with zero size, and the next plate
                        ' starts at the same X.
                        If TankData.Tank.Row(CentreRow).Plates(i).PlateOrientation = "H" Then
                            If OddRows <> 0 Then
                                GraphicsData.DrawData.Row(CentreRow).PlateArr(i).PlateRect.Y = -(TankData.Tank.Row(CentreRow).Plates(i).PlateWidth / 2)
                            End If
                            GraphicsData.DrawData.Row(CentreRow).PlateArr(i).PlateRect.Width = TankData.Tank.Row(CentreRow).Plates(i).PlateLength
                            GraphicsData.DrawData.Row(CentreRow).PlateArr(i).PlateRect.Height = TankData.Tank.Row(CentreRow).Plates(i).PlateWidth
                        ElseIf TankData.Tank.Row(CentreRow).Plates(i).PlateOrientation = "V" Then
                            If OddRows <> 0 Then
                                GraphicsData.DrawData.Row(CentreRow).PlateArr(i).PlateRect.Y = -(TankData.Tank.Row(CentreRow).Plates(i).PlateLength / 2)
                            Else
                                GraphicsData.DrawData.Row(CentreRow).PlateArr(i).PlateRect.Y = 0
                            End If
                            GraphicsData.DrawData.Row(CentreRow).PlateArr(i).PlateRect.Width = TankData.Tank.Row(CentreRow).Plates(i).PlateWidth
                            GraphicsData.DrawData.Row(CentreRow).PlateArr(i).PlateRect.Height = TankData.Tank.Row(CentreRow).Plates(i).PlateLength
                        End If
                    Catch ex As Exception
                    End Try
                Next i
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Places one row above the centre by putting each plate's bottom edge on the highest top edge
    ''' it overlaps in Row+1; Row+1 must already be filled.
    ''' </summary>
    Private Sub FillAboveRow(ByVal Row As Double, ByVal MouseOffsetX As Double, ByVal ctrl As System.Windows.Forms.Control)
        Dim i As Integer
        Dim YPosition As Double
        Dim x As Double
        Dim Coor As New RegionCoordinates

        'This is assuming all the plates have a fixed width
        Try
            ' If the tank row has no plates the ReDim throws and two slots are made, but the
            ' following read of Plates(0) then throws out to the Try in ZoomScroll.
            ReDim GraphicsData.DrawData.Row(Row).PlateArr(0 To TankData.Tank.Row(Row).Plates.Length - 1)
        Catch ex As Exception
            ReDim GraphicsData.DrawData.Row(Row).PlateArr(0 To 1)
        End Try
        ' Rows are centred on x = 0 the same way as the centre row.
        GraphicsData.DrawData.Row(Row).PlateArr(0).PlateRect.X = -(TotalRowLength(Row) / 2)
        x = GraphicsData.DrawData.Row(Row).PlateArr(0).PlateRect.X
        ' TankSide is kept as the smallest left edge seen among the rows above.
        If GraphicsData.DrawData.TankSide > GraphicsData.DrawData.Row(Row).PlateArr(0).PlateRect.X Then
            GraphicsData.DrawData.TankSide = GraphicsData.DrawData.Row(Row).PlateArr(0).PlateRect.X
        End If
        If TankData.Tank.Row(Row).Plates(0).PlateOrientation = "H" Then
            Dim YCoor As Double = DirectlyBeneath(Row, 0, x, ctrl)
            Dim PlateWidth As Double = TankData.Tank.Row(Row).Plates(0).PlateWidth
            ' Subtracting the plate's own height makes its bottom (Y + height) equal to the top
            ' edge returned for the row beneath.
            GraphicsData.DrawData.Row(Row).PlateArr(0).PlateRect.Y = YCoor - PlateWidth
            GraphicsData.DrawData.Row(Row).PlateArr(0).PlateRect.Width = TankData.Tank.Row(Row).Plates(0).PlateLength
            GraphicsData.DrawData.Row(Row).PlateArr(0).PlateRect.Height = TankData.Tank.Row(Row).Plates(0).PlateWidth
        ElseIf TankData.Tank.Row(Row).Plates(0).PlateOrientation = "V" Then
            Dim YCoor As Double = DirectlyBeneath(Row, 0, x, ctrl)
            Dim PlateLength As Double = TankData.Tank.Row(Row).Plates(0).PlateLength
            GraphicsData.DrawData.Row(Row).PlateArr(0).PlateRect.Y = YCoor - PlateLength
            GraphicsData.DrawData.Row(Row).PlateArr(0).PlateRect.Width = TankData.Tank.Row(Row).Plates(0).PlateWidth
            GraphicsData.DrawData.Row(Row).PlateArr(0).PlateRect.Height = TankData.Tank.Row(Row).Plates(0).PlateLength
        End If

        For i = 1 To GraphicsData.DrawData.Row(Row).PlateArr.Length - 1
            ' Same left-to-right chaining as the centre row; a plate whose orientation is neither
            ' "H" nor "V" keeps a zero-size rectangle.
            GraphicsData.DrawData.Row(Row).PlateArr(i).PlateRect.X = GraphicsData.DrawData.Row(Row).PlateArr(i - 1).PlateRect.X + GraphicsData.DrawData.Row(Row).PlateArr(i - 1).PlateRect.Width
            x = GraphicsData.DrawData.Row(Row).PlateArr(i).PlateRect.X
            If TankData.Tank.Row(Row).Plates(i).PlateOrientation = "H" Then
                Dim YCoor As Double = DirectlyBeneath(Row, i, x, ctrl)
                Dim PlateWidth As Double = TankData.Tank.Row(Row).Plates(i).PlateWidth
                GraphicsData.DrawData.Row(Row).PlateArr(i).PlateRect.Y = YCoor - PlateWidth
                GraphicsData.DrawData.Row(Row).PlateArr(i).PlateRect.Width = TankData.Tank.Row(Row).Plates(i).PlateLength
                GraphicsData.DrawData.Row(Row).PlateArr(i).PlateRect.Height = TankData.Tank.Row(Row).Plates(i).PlateWidth
            ElseIf TankData.Tank.Row(Row).Plates(i).PlateOrientation = "V" Then
                Dim YCoor As Double = DirectlyBeneath(Row, i, x, ctrl)
                Dim PlateLength As Double = TankData.Tank.Row(Row).Plates(i).PlateLength
                GraphicsData.DrawData.Row(Row).PlateArr(i).PlateRect.Y = YCoor - PlateLength
                GraphicsData.DrawData.Row(Row).PlateArr(i).PlateRect.Width = TankData.Tank.Row(Row).Plates(i).PlateWidth
                GraphicsData.DrawData.Row(Row).PlateArr(i).PlateRect.Height = TankData.Tank.Row(Row).Plates(i).PlateLength
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the smallest Top among the plates of ThisRow+1 that contain this plate's left end,
    ''' right end or midpoint, which is the highest edge in a Y-down layout that the plate must sit
    ''' on.
    ''' </summary>
    Private Function DirectlyBeneath(ByVal ThisRow As Integer, ByVal ThisPlate As Integer, ByVal XCoor As Double, ByVal ctrl As System.Windows.Forms.Control) As Double
        Dim StartingPoint As Double
        Dim ThisStartPoint As Double
        Dim ThisEndPoint As Double
        Dim CurrentPlateStartX As Double
        Dim CurrentPlateEndX As Double
        Dim CurrentPlateLength As Double
        Dim PlateMidPoint As Integer
        Dim PlateBelowCount As Integer
        Dim i As Integer
        Dim StartingIndex As Integer
        Dim EndingIndex As Integer
        Dim MidIndex As Integer
        Dim Coor As New RegionCoordinates

        Try
            ' Adding CentreX/Scale moves both rows into the same offset frame before the overlap
            ' tests; the same offset goes on every X compared, so it does not change which plates
            ' match.
            ThisStartPoint = GraphicsData.DrawData.Row(ThisRow).PlateArr(ThisPlate).PlateRect.X + (RegionCoordinates.Coor.CentreX / Common.CommonAtt.Scale)
            ' The extent along the row is PlateLength for H and PlateWidth otherwise, which
            ' matches the rectangle width set by the fill methods.
            If TankData.Tank.Row(ThisRow).Plates(ThisPlate).PlateOrientation.ToUpper = "H" Then
                CurrentPlateLength = TankData.Tank.Row(ThisRow).Plates(ThisPlate).PlateLength
            Else
                CurrentPlateLength = TankData.Tank.Row(ThisRow).Plates(ThisPlate).PlateWidth
            End If
            ThisEndPoint = ThisStartPoint + CurrentPlateLength
            ' The midpoint is rounded by CInt, which rounds halves to even.
            PlateMidPoint = CInt((ThisStartPoint + CurrentPlateLength / 2))

            ' Throws when this is the last row or Row(ThisRow+1) has no PlateArr, which sends
            ' control to the outer fallback.
            PlateBelowCount = GraphicsData.DrawData.Row(ThisRow + 1).PlateArr.Length - 1
            i = 0
            Dim PlaneOne As Integer
            Dim PlaneTwo As Integer
            Dim PlaneThree As Integer
            Dim Foundx1 As Boolean = False
            Dim Foundx2 As Boolean = False
            Dim Foundx3 As Boolean = False
            Try
                For i = 0 To PlateBelowCount
                    ' Start and length of each plate below are rounded to whole units before the
                    ' containment tests.
                    CurrentPlateStartX = CInt((GraphicsData.DrawData.Row(ThisRow + 1).PlateArr(i).PlateRect.X + (RegionCoordinates.Coor.CentreX / Common.CommonAtt.Scale)))

                    If TankData.Tank.Row(ThisRow + 1).Plates(i).PlateOrientation.ToUpper = "H" Then
                        CurrentPlateLength = CInt(TankData.Tank.Row(ThisRow + 1).Plates(i).PlateLength)
                    Else
                        CurrentPlateLength = CInt(TankData.Tank.Row(ThisRow + 1).Plates(i).PlateWidth)
                    End If

                    CurrentPlateEndX = CurrentPlateStartX + CurrentPlateLength

                    ' Bounds are inclusive and only the first match is kept, so a point on a
                    ' shared edge goes to the left-hand plate; a point matching no plate leaves
                    ' its index at 0.
                    If Foundx1 = False Then
                        If ThisStartPoint >= CurrentPlateStartX And ThisStartPoint <= CurrentPlateEndX Then
                            PlaneOne = i
                            Foundx1 = True
                        End If
                    End If
                    If Foundx2 = False Then
                        If ThisEndPoint >= CurrentPlateStartX And ThisEndPoint <= CurrentPlateEndX Then
                            PlaneTwo = i
                            Foundx2 = True
                        End If
                    End If
                    If Foundx3 = False Then
                        If PlateMidPoint >= CurrentPlateStartX And PlateMidPoint <= CurrentPlateEndX Then
                            PlaneThree = i
                            Foundx3 = True
                        End If
                    End If
                Next i
                ' The same offset is added to both sides of each comparison, so the choice depends
                ' only on the raw Top values.
                Dim AppliedCentreYOrdinates As Double = (RegionCoordinates.Coor.CentreY / Common.CommonAtt.Scale)
                ' Example: with tops of 10 for the start plate, 5 for the end plate and -20 for
                ' the mid plate, 5 is taken here and then -20 below.
                If (GraphicsData.DrawData.Row(ThisRow + 1).PlateArr(PlaneOne).PlateRect.Top + AppliedCentreYOrdinates) <
                        (GraphicsData.DrawData.Row(ThisRow + 1).PlateArr(PlaneTwo).PlateRect.Top + AppliedCentreYOrdinates) Then
                    StartingPoint = GraphicsData.DrawData.Row(ThisRow + 1).PlateArr(PlaneOne).PlateRect.Top
                Else
                    StartingPoint = GraphicsData.DrawData.Row(ThisRow + 1).PlateArr(PlaneTwo).PlateRect.Top
                End If

                If (GraphicsData.DrawData.Row(ThisRow + 1).PlateArr(PlaneThree).PlateRect.Top + AppliedCentreYOrdinates) < StartingPoint + AppliedCentreYOrdinates Then
                    StartingPoint = GraphicsData.DrawData.Row(ThisRow + 1).PlateArr(PlaneThree).PlateRect.Top
                End If
            Catch ex As Exception
                ' If indexing the row below fails after the scan starts, that row's first plate's
                ' Top is used.
                StartingPoint = GraphicsData.DrawData.Row(ThisRow + 1).PlateArr(0).PlateRect.Top
            End Try
        Catch ex As Exception
            ' Fallback is halfway between TankBottom and TankTop; with 0 and 600 it gives 0 - (0 -
            ' 600) / 2 = 300.
            StartingPoint = GraphicsData.DrawData.TankBottom - ((GraphicsData.DrawData.TankBottom - GraphicsData.DrawData.TankTop) / 2)
        End Try
        Return StartingPoint
    End Function

    ''' <summary>
    ''' Mirror of DirectlyBeneath for rows below the centre: returns the largest Bottom among the
    ''' plates of ThisRow-1 that hold this plate's start, end or midpoint, rounded to an Integer.
    ''' </summary>
    Private Function DirectlyAbove(ByVal ThisRow As Integer, ByVal ThisPlate As Integer, ByVal XCoor As Integer, ByVal ctrl As System.Windows.Forms.Control) As Integer
        Dim StartingPoint As Integer
        Dim ThisStartPoint As Double
        Dim ThisEndPoint As Double
        Dim CurrentPlateStartX As Integer
        Dim CurrentPlateEndX As Integer
        Dim CurrentPlateLength As Double
        Dim PlateMidPoint As Double
        Dim AbovePoint As Integer
        Dim i As Integer
        Dim Coor As New RegionCoordinates

        ' Same CentreX/Scale shift as in DirectlyBeneath, so the start, end and midpoint can be
        ' compared with the plates of the row above.
        ThisStartPoint = GraphicsData.DrawData.Row(ThisRow).PlateArr(ThisPlate).PlateRect.X + (RegionCoordinates.Coor.CentreX / Common.CommonAtt.Scale)

        If TankData.Tank.Row(ThisRow).Plates(ThisPlate).PlateOrientation.ToUpper = "H" Then
            CurrentPlateLength = TankData.Tank.Row(ThisRow).Plates(ThisPlate).PlateLength
        Else
            CurrentPlateLength = TankData.Tank.Row(ThisRow).Plates(ThisPlate).PlateWidth
        End If
        ThisEndPoint = ThisStartPoint + CurrentPlateLength
        PlateMidPoint = ThisStartPoint + CurrentPlateLength / 2

        ' This lookup is outside the Try, so a missing row above throws out to FillBelowRow.
        AbovePoint = GraphicsData.DrawData.Row(ThisRow - 1).PlateArr.Length - 1
        i = 0
        Dim PlaneOne As Integer
        Dim PlaneTwo As Integer
        Dim PlaneThree As Integer
        Dim CurrentPlateLengthDouble As Double
        Dim CurrentPlatePosition As Integer
        Dim Foundx1 As Boolean = False
        Dim Foundx2 As Boolean = False
        Dim Foundx3 As Boolean = False

        Try
            For i = 0 To AbovePoint
                ' The start and end of each plate above are held as Integers, while this plate's
                ' start, end and midpoint stay unrounded.
                CurrentPlateStartX = CInt(GraphicsData.DrawData.Row(ThisRow - 1).PlateArr(i).PlateRect.X + (RegionCoordinates.Coor.CentreX / Common.CommonAtt.Scale))
                If TankData.Tank.Row(ThisRow - 1).Plates(i).PlateOrientation.ToUpper = "H" Then
                    CurrentPlateLengthDouble = TankData.Tank.Row(ThisRow - 1).Plates(i).PlateLength
                Else
                    CurrentPlateLengthDouble = TankData.Tank.Row(ThisRow - 1).Plates(i).PlateWidth
                End If
                CurrentPlatePosition = CInt(CurrentPlateStartX + CurrentPlateLengthDouble)

                ' Inclusive bounds and first match wins, as in DirectlyBeneath; any point that
                ' matches nothing falls back to plate index 0.
                If Foundx1 = False Then
                    If ThisStartPoint >= CurrentPlateStartX And ThisStartPoint <= CurrentPlatePosition Then
                        PlaneOne = i
                        Foundx1 = True
                    End If
                End If
                If Foundx2 = False Then
                    If ThisEndPoint >= CurrentPlateStartX And ThisEndPoint <= CurrentPlatePosition Then
                        PlaneTwo = i
                        Foundx2 = True
                    End If
                End If
                If Foundx3 = False Then
                    If PlateMidPoint >= CurrentPlateStartX And PlateMidPoint <= CurrentPlatePosition Then
                        PlaneThree = i
                        Foundx3 = True
                    End If
                End If
            Next i
            ' The offset is rounded but added to both sides, so only the Bottom values decide
            ' which plate is chosen.
            Dim AppliedCentreYOrdinates As Integer = CInt(RegionCoordinates.Coor.CentreY / Common.CommonAtt.Scale)
            ' Keeps the lower of the two end plates' bottom edges, then lets the middle plate
            ' replace it if it reaches lower still.
            If GraphicsData.DrawData.Row(ThisRow - 1).PlateArr(PlaneOne).PlateRect.Bottom + AppliedCentreYOrdinates >
                        GraphicsData.DrawData.Row(ThisRow - 1).PlateArr(PlaneTwo).PlateRect.Bottom + AppliedCentreYOrdinates Then
                StartingPoint = CInt(GraphicsData.DrawData.Row(ThisRow - 1).PlateArr(PlaneOne).PlateRect.Bottom)
            Else
                StartingPoint = CInt(GraphicsData.DrawData.Row(ThisRow - 1).PlateArr(PlaneTwo).PlateRect.Bottom)
            End If

            If (GraphicsData.DrawData.Row(ThisRow - 1).PlateArr(PlaneThree).PlateRect.Bottom + AppliedCentreYOrdinates) > StartingPoint + AppliedCentreYOrdinates Then
                StartingPoint = CInt((GraphicsData.DrawData.Row(ThisRow - 1).PlateArr(PlaneThree).PlateRect.Bottom))
            End If
        Catch ex As Exception
            ' If indexing the row above fails during the scan, the first plate's Bottom is used.
            StartingPoint = CInt((GraphicsData.DrawData.Row(ThisRow - 1).PlateArr(0).PlateRect.Bottom))
        End Try

        Return StartingPoint
    End Function


    ''' <summary>
    ''' Places one row below the centre by putting each plate's top edge on the lowest bottom edge
    ''' it overlaps in Row-1; Row-1 must already be filled.
    ''' </summary>
    Private Sub FillBelowRow(ByVal Row As Integer, ByVal MouseOffsetX As Double, ByVal ctrl As System.Windows.Forms.Control)
        Try
            Dim i As Integer
            Dim x As Double
            Dim YCoor As Double
            Dim Coor As New RegionCoordinates

            ' A row without plates throws here and the whole row is skipped, leaving its previous
            ' PlateArr untouched.
            ReDim GraphicsData.DrawData.Row(Row).PlateArr(0 To TankData.Tank.Row(Row).Plates.Length - 1)
            GraphicsData.DrawData.Row(Row).PlateArr(0).PlateRect.X = -(TotalRowLength(Row) / 2)
            x = GraphicsData.DrawData.Row(Row).PlateArr(0).PlateRect.X

            If TankData.Tank.Row(Row).Plates(0).PlateOrientation = "H" Then
                YCoor = 0
                ' The returned bottom edge becomes this plate's Y, so it hangs directly under the
                ' row above with no gap.
                YCoor = DirectlyAbove(Row, 0, x, ctrl)
                GraphicsData.DrawData.Row(Row).PlateArr(0).PlateRect.Y = YCoor
                GraphicsData.DrawData.Row(Row).PlateArr(0).PlateRect.Width = TankData.Tank.Row(Row).Plates(0).PlateLength
                GraphicsData.DrawData.Row(Row).PlateArr(0).PlateRect.Height = TankData.Tank.Row(Row).Plates(0).PlateWidth
            ElseIf TankData.Tank.Row(Row).Plates(0).PlateOrientation = "V" Then
                YCoor = 0
                YCoor = DirectlyAbove(Row, 0, x, ctrl)
                GraphicsData.DrawData.Row(Row).PlateArr(0).PlateRect.Y = YCoor
                GraphicsData.DrawData.Row(Row).PlateArr(0).PlateRect.Width = TankData.Tank.Row(Row).Plates(0).PlateWidth
                GraphicsData.DrawData.Row(Row).PlateArr(0).PlateRect.Height = TankData.Tank.Row(Row).Plates(0).PlateLength
            End If
            ' Plates chain left to right from the first plate's X, exactly as in the other fill
            ' methods.
            For i = 1 To GraphicsData.DrawData.Row(Row).PlateArr.Length - 1
                Dim xAlternative As Double = 0
                YCoor = 0
                ' A plate that throws keeps its default rectangle, and the loop goes on with the
                ' next plate, whose X is then taken from that default rectangle.
                Try
                    GraphicsData.DrawData.Row(Row).PlateArr(i).PlateRect.X = GraphicsData.DrawData.Row(Row).PlateArr(i - 1).PlateRect.X + GraphicsData.DrawData.Row(Row).PlateArr(i - 1).PlateRect.Width
                    x = GraphicsData.DrawData.Row(Row).PlateArr(i).PlateRect.X
                    If TankData.Tank.Row(Row).Plates(i).PlateOrientation = "H" Then
                        YCoor = DirectlyAbove(Row, i, x, ctrl)
                        GraphicsData.DrawData.Row(Row).PlateArr(i).PlateRect.Y = YCoor
                        GraphicsData.DrawData.Row(Row).PlateArr(i).PlateRect.Width = TankData.Tank.Row(Row).Plates(i).PlateLength
                        GraphicsData.DrawData.Row(Row).PlateArr(i).PlateRect.Height = TankData.Tank.Row(Row).Plates(i).PlateWidth
                    ElseIf TankData.Tank.Row(Row).Plates(i).PlateOrientation = "V" Then
                        YCoor = DirectlyAbove(Row, i, x, ctrl)
                        GraphicsData.DrawData.Row(Row).PlateArr(i).PlateRect.Y = YCoor
                        GraphicsData.DrawData.Row(Row).PlateArr(i).PlateRect.Width = TankData.Tank.Row(Row).Plates(i).PlateWidth
                        GraphicsData.DrawData.Row(Row).PlateArr(i).PlateRect.Height = TankData.Tank.Row(Row).Plates(i).PlateLength
                    End If
                Catch ex As Exception
                End Try
            Next i
        Catch ex As Exception
        End Try
    End Sub

End Class
