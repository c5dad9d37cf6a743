' Converts the transverse strips of one plate into drawing rectangles in GraphicsData.DrawData,
' scaled by Common.CommonAtt.Scale and placed relative to the plate edges passed in. FillHorTrans
' sizes the plate's TransArr to the number of strips. It then uses the corner the plate is
' referenced from to measure each strip's X from the left or right edge and its Y from the top or
' bottom edge, swapping the vertical edge when a strip's scan direction is not SAME. Each entry of
' a strip's NotsArr becomes a NotRect with the strip's X and width, and TransDefects is then
' called with a flag pair that tells whether that strip was measured from the bottom.
Imports MilaBex.Physical.Geographic
Partial Public Class FillGraphicData

    ''' <summary>
    ''' Row and Plate index both TankData.Tank.Row(...).Plates and the parallel
    ''' GraphicsData.DrawData.Row(...).PlateArr, so the draw arrays must already hold these indexes.
    ''' PlateLeft, PlateRight, PlateTop and PlateBottom are the plate edges in drawing units.
    ''' ScaledTrackwidth is already in drawing units and is given to every strip and span.
    ''' PlateReference is compared against BL, BR, TR and TL without regard to case.
    ''' </summary>
    Private Sub FillHorTrans(Row As Integer, Plate As Integer, PlateLeft As Integer, PlateRight As Integer, PlateTop As Integer, PlateBottom As Integer, ScaledTrackwidth As Double, PlateReference As String)

        ' With no strip array the method returns before the ReDim below, so any TransArr left by
        ' an earlier fill of this plate stays as it was.
        If TankData.Tank.Row(Row).Plates(Plate).Transverse Is Nothing Then
            Exit Sub
        End If
        Dim NumTransvers As Integer = TankData.Tank.Row(Row).Plates(Plate).Transverse.Length


        ' An empty strip array also returns before the ReDim, keeping the earlier draw data for
        ' this plate.
        If NumTransvers = 0 Then
            Exit Sub
        End If
        ' ReDim without Preserve discards earlier entries, so every strip starts from a default
        ' entry with no NotArr, and index a of TransArr matches index a of Transverse.
        ReDim GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(NumTransvers - 1)

        ' a walks the strips and jNot the spans of the current strip; all four corner cases share
        ' both.
        Dim a As Integer
        Dim jNot As Integer


        '##################################
        'ÄNDRING 13-12-2013
        'MIRROR(<)) 3D HANTERING
        Dim ScaledChannelWidth As Double
        ' ScaledChannelWidth is DefectWidth times NumberOfChannelsToConsume and is only used to
        ' turn the width offset below into drawing units.
        ScaledChannelWidth = Common.CommonAtt.DefectWidth * Common.CommonAtt.NumberOfChannelsToConsume
        Dim WidthAjustment As Double = 0
        ' The shift applies only when the plate has a positive FloormapDataWidthOffset and the
        ' machine is not VS2. Otherwise WidthAjustment stays 0 and strips sit exactly at
        ' DistanceX.
        If TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset > 0 And Common.CommonAtt.MachineUsed <> Common.MachineType.VS2 Then
            Dim Translate As Double
            '####################################################################################
            'Konvertering från W  till 3D
            Translate = TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset / Common.CommonAtt.DefectWidthinMM_3D
            ' Example: offset 10, DefectWidthinMM_3D 2, DefectWidth 3 and
            ' NumberOfChannelsToConsume 4 give Translate 5, ScaledChannelWidth 12 and
            ' WidthAjustment -60. Left-referenced strips subtract it and move 60 to the right, and
            ' right-referenced strips add it and move 60 to the left, so both move toward the
            ' inside of the plate.
            WidthAjustment = WidthAjustment - Translate * ScaledChannelWidth
        End If

        ' The L or R letter decides whether X is taken from PlateLeft or PlateRight. The B or T
        ' letter decides which vertical edge a SAME strip is measured from.
        Select Case PlateReference.ToUpper
            Case "BL"
                ' BL: SAME strips are measured up from PlateBottom and the others down from
                ' PlateTop. There is no exception handling here, so a failure on one strip ends
                ' the method and the remaining strips keep their default entries.
                For a = 0 To NumTransvers - 1
                    Dim ScanDirection As String = TankData.Tank.Row(Row).Plates(Plate).Transverse(a).ScanDirection
                    ' Comparing a String with "" in VB is also true for Nothing, so a missing or
                    ' blank direction falls back to SAME; any other text that is not SAME in some
                    ' casing takes the Else branch.
                    If ScanDirection = "" Or ScanDirection = Nothing Then
                        ScanDirection = "SAME"
                    End If
                    If ScanDirection.ToUpper = "SAME" Then
                        ' X is the same in both branches of a corner; only Y and the anchoring of
                        ' the spans change with the scan direction.
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.X = CType(PlateLeft + ((TankData.Tank.Row(Row).Plates(Plate).Transverse(a).DistanceX * Common.CommonAtt.Scale) - WidthAjustment), Single)
                        ' Y is the strip's upper edge, Length above the bottom. Example:
                        ' PlateBottom 500, Length 100, DistanceY 20 and Scale 2 give Y 300 and
                        ' Height 160, so the lower edge is at 460, which is DistanceY above the
                        ' bottom.
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.Y = CType(PlateBottom - (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).Length * Common.CommonAtt.Scale), Single) '' 0 in svg
                        ' Height covers the range from DistanceY to Length in plate units, and
                        ' every branch in every corner uses this same formula.
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.Height = CType(((TankData.Tank.Row(Row).Plates(Plate).Transverse(a).Length * Common.CommonAtt.Scale) - (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).DistanceY * Common.CommonAtt.Scale)), Single)
                        ' Every strip gets the same width, and none of the Transverse data changes
                        ' it.
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.Width = CType(ScaledTrackwidth, Single)

                        ' Only strips with a NotsArr get NotArr entries and a TransDefects call;
                        ' for other strips NotArr stays as the ReDim of TransArr left it.
                        If TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr Is Nothing Then
                            '' trans with no nots -> trans from edge to edge
                        Else
                            Dim NumNots As Integer = TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr.Length
                            ' An empty NotsArr makes NumNots -1, so the ReDim creates an empty
                            ' NotArr, the loop does not run, and TransDefects is still called.
                            NumNots -= 1
                            ' ReDim without Preserve replaces any NotArr left from an earlier
                            ' fill.
                            ReDim GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(NumNots)
                            For jNot = 0 To NumNots
                                ' Spans reuse the strip's X, so TransRect.X must be assigned
                                ' before this loop.
                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.X = GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.X
                                ' Bottom-anchored span: Y is Ends above PlateBottom and the height
                                ' runs down to Start. Example: PlateBottom 500, Start 30, Ends 70
                                ' and Scale 2 give Y 360 and Height 80, which covers 360 to 440.
                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.Y = CType(PlateBottom - (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr(jNot).Ends * Common.CommonAtt.Scale), Single)
                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.Width = CType(ScaledTrackwidth, Single)
                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.Height = CType(((TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr(jNot).Ends - TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr(jNot).Start) * Common.CommonAtt.Scale) - (0), Single)
                            Next jNot
                            ' Across all four corners, the True, True pair goes with
                            ' bottom-anchored strips and False, False with top-anchored ones.
                            ' TransDefects runs only after NotArr is filled, and it receives the
                            ' strip index a.
                            TransDefects(True, True, Row, Plate, a)
                        End If
                    Else
                        ' Opposite direction: the X is the same as above, but the strip and its
                        ' spans are measured down from PlateTop.
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.X = CType(PlateLeft + ((TankData.Tank.Row(Row).Plates(Plate).Transverse(a).DistanceX * Common.CommonAtt.Scale) - WidthAjustment), Single)
                        ' Example: PlateTop 100, DistanceY 20, Length 100 and Scale 2 give Y 140
                        ' and Height 160, so the strip spans 140 to 300.
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.Y = CType(PlateTop + (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).DistanceY * Common.CommonAtt.Scale), Single) '' 0 in svg
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.Height = CType(((TankData.Tank.Row(Row).Plates(Plate).Transverse(a).Length * Common.CommonAtt.Scale) - (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).DistanceY * Common.CommonAtt.Scale)), Single)
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.Width = CType(ScaledTrackwidth, Single)

                        If TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr Is Nothing Then
                            '' trans with no nots -> trans from edge to edge
                        Else
                            Dim NumNots As Integer = TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr.Length
                            NumNots -= 1
                            ReDim GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(NumNots)
                            For jNot = 0 To NumNots
                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.X = GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.X
                                ' Top-anchored span: Y is Start below PlateTop and the height runs
                                ' down to Ends, mirroring the bottom-anchored formula.
                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.Y = CType(PlateTop + (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr(jNot).Start * Common.CommonAtt.Scale), Single)
                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.Width = CType(ScaledTrackwidth, Single)
                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.Height = CType(((TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr(jNot).Ends - TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr(jNot).Start) * Common.CommonAtt.Scale) - (0), Single)
                            Next jNot
                            ' The strip is top-anchored, so the False pair is passed.
                            TransDefects(False, False, Row, Plate, a)
                        End If
                    End If
                Next a
            ' BR: the vertical handling is the same as in BL, with X measured in from PlateRight;
            ' as in BL, an exception leaves the method.
            Case "BR"
                For a = 0 To NumTransvers - 1
                    Dim ScanDirection As String = TankData.Tank.Row(Row).Plates(Plate).Transverse(a).ScanDirection
                    If ScanDirection = "" Or ScanDirection = Nothing Then
                        ScanDirection = "SAME"
                    End If
                    If ScanDirection.ToUpper = "SAME" Then
                        ' Subtracting ScaledTrackwidth makes DistanceX the gap between PlateRight
                        ' and the strip's right edge. Example: PlateRight 800, DistanceX 50, Scale
                        ' 2, ScaledTrackwidth 10 and no adjustment give X 690, with the right edge
                        ' at 700, which is 100 in from the edge.
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.X = CType(PlateRight - (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).DistanceX * Common.CommonAtt.Scale) - ScaledTrackwidth + WidthAjustment, Single)
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.Y = CType(PlateBottom - (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).Length * Common.CommonAtt.Scale), Single) '' 0 in svg
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.Height = CType(((TankData.Tank.Row(Row).Plates(Plate).Transverse(a).Length * Common.CommonAtt.Scale) - (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).DistanceY * Common.CommonAtt.Scale)), Single)
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.Width = CType(ScaledTrackwidth, Single)

                        If TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr Is Nothing Then
                            '' trans with no nots -> trans from edge to edge
                        Else
                            Dim NumNots As Integer = TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr.Length
                            NumNots -= 1
                            ReDim GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(NumNots)
                            For jNot = 0 To NumNots
                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.X = GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.X
                                ' Spans use the bottom formula, the same as their strip.
                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.Y = CType(PlateBottom - (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr(jNot).Ends * Common.CommonAtt.Scale), Single)
                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.Width = CType(ScaledTrackwidth, Single)
                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.Height = CType(((TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr(jNot).Ends - TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr(jNot).Start) * Common.CommonAtt.Scale) - (0), Single)
                            Next jNot
                            ' The strip is bottom-anchored, as in the BL SAME branch, so the True
                            ' pair is passed.
                            TransDefects(True, True, Row, Plate, a)
                        End If
                    Else
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.X = CType(PlateRight - (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).DistanceX * Common.CommonAtt.Scale) - ScaledTrackwidth + WidthAjustment, Single)
                        ' The Else branch of BR anchors to PlateTop exactly as the one in BL does.
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.Y = CType(PlateTop + (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).DistanceY * Common.CommonAtt.Scale), Single) '' 0 in svg
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.Height = CType(((TankData.Tank.Row(Row).Plates(Plate).Transverse(a).Length * Common.CommonAtt.Scale) - (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).DistanceY * Common.CommonAtt.Scale)), Single)
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.Width = CType(ScaledTrackwidth, Single)

                        If TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr Is Nothing Then
                            '' trans with no nots -> trans from edge to edge
                        Else
                            Dim NumNots As Integer = TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr.Length
                            NumNots -= 1
                            ReDim GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(NumNots)
                            For jNot = 0 To NumNots
                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.X = GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.X
                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.Y = CType(PlateTop + (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr(jNot).Start * Common.CommonAtt.Scale), Single)
                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.Width = CType(ScaledTrackwidth, Single)
                                GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.Height = CType(((TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr(jNot).Ends - TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr(jNot).Start) * Common.CommonAtt.Scale) - (0), Single)
                            Next jNot
                            ' The strip is top-anchored, so the False pair is passed.
                            TransDefects(False, False, Row, Plate, a)
                        End If
                    End If
                Next a
            ' TR: X comes from PlateRight as in BR, but the vertical sense is swapped, so SAME
            ' strips are measured down from PlateTop and the others up from PlateBottom.
            Case "TR"
                For a = 0 To NumTransvers - 1
                    Dim ScanDirection As String = TankData.Tank.Row(Row).Plates(Plate).Transverse(a).ScanDirection
                    If ScanDirection = "" Or ScanDirection = Nothing Then
                        ScanDirection = "SAME"
                    End If
                    ' An exception on a strip resets that strip to an empty entry, so it is not
                    ' drawn half filled, and the loop goes on with the next one.
                    Try
                        If ScanDirection.ToUpper = "SAME" Then
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.X = CType(PlateRight - (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).DistanceX * Common.CommonAtt.Scale) - ScaledTrackwidth + WidthAjustment, Single)
                            ' On a top corner, SAME means measured from PlateTop, the reverse of
                            ' BL and BR.
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.Y = CType(PlateTop + (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).DistanceY * Common.CommonAtt.Scale), Single) '' 0 in svg
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.Height = CType(((TankData.Tank.Row(Row).Plates(Plate).Transverse(a).Length * Common.CommonAtt.Scale) - (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).DistanceY * Common.CommonAtt.Scale)), Single)
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.Width = CType(ScaledTrackwidth, Single)

                            If TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr Is Nothing Then
                                '' trans with no nots -> trans from edge to edge
                            Else
                                Dim NumNots As Integer = TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr.Length
                                NumNots -= 1
                                ReDim GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(NumNots)
                                For jNot = 0 To NumNots
                                    GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.X = GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.X
                                    GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.Y = CType(PlateTop + (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr(jNot).Start * Common.CommonAtt.Scale), Single)
                                    GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.Width = CType(ScaledTrackwidth, Single)
                                    GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.Height = CType(((TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr(jNot).Ends - TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr(jNot).Start) * Common.CommonAtt.Scale) - (0), Single)
                                Next jNot
                                ' SAME on a top corner is top-anchored, hence False, False.
                                TransDefects(False, False, Row, Plate, a)
                            End If
                        Else
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.X = CType(PlateRight - (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).DistanceX * Common.CommonAtt.Scale) - ScaledTrackwidth + WidthAjustment, Single)
                            ' Example: PlateBottom 500, Length 100 and Scale 2 give Y 300, the
                            ' same as in the BL SAME case.
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.Y = CType(PlateBottom - (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).Length * Common.CommonAtt.Scale), Single) '' 0 in svg
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.Height = CType(((TankData.Tank.Row(Row).Plates(Plate).Transverse(a).Length * Common.CommonAtt.Scale) - (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).DistanceY * Common.CommonAtt.Scale)), Single)
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.Width = CType(ScaledTrackwidth, Single)

                            If TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr Is Nothing Then
                                '' trans with no nots -> trans from edge to edge
                            Else
                                Dim NumNots As Integer = TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr.Length
                                NumNots -= 1
                                ReDim GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(NumNots)
                                For jNot = 0 To NumNots
                                    GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.X = GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.X
                                    ' This bottom-anchored span formula matches the one used in BL
                                    ' and BR.
                                    GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.Y = CType(PlateBottom - (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr(jNot).Ends * Common.CommonAtt.Scale), Single)
                                    GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.Width = CType(ScaledTrackwidth, Single)
                                    GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.Height = CType(((TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr(jNot).Ends - TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr(jNot).Start) * Common.CommonAtt.Scale) - (0), Single)
                                Next jNot
                                ' The strip is bottom-anchored, so True, True is passed, matching
                                ' the SAME branches of BL and BR.
                                TransDefects(True, True, Row, Plate, a)
                            End If
                        End If
                    Catch ex As Exception
                        'If Transverse Has Scandirection but is empty
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a) = Nothing
                    End Try
                Next a
            ' TL: X comes from PlateLeft as in BL, and the vertical handling is as in TR.
            Case "TL"
                For a = 0 To NumTransvers - 1
                    Dim ScanDirection As String = TankData.Tank.Row(Row).Plates(Plate).Transverse(a).ScanDirection
                    If ScanDirection = "" Or ScanDirection = Nothing Then
                        ScanDirection = "SAME"
                    End If
                    Try
                        If ScanDirection.ToUpper = "SAME" Then
                            ' WidthAjustment is subtracted on left-referenced corners and added on
                            ' right-referenced ones, so the shift always points inward.
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.X = CType(PlateLeft + ((TankData.Tank.Row(Row).Plates(Plate).Transverse(a).DistanceX * Common.CommonAtt.Scale) - WidthAjustment), Single)
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.Y = CType(PlateTop + (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).DistanceY * Common.CommonAtt.Scale), Single) '' 0 in svg
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.Height = CType(((TankData.Tank.Row(Row).Plates(Plate).Transverse(a).Length * Common.CommonAtt.Scale) - (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).DistanceY * Common.CommonAtt.Scale)), Single)
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.Width = CType(ScaledTrackwidth, Single)

                            If TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr Is Nothing Then
                                '' trans with no nots -> trans from edge to edge
                            Else
                                Dim NumNots As Integer = TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr.Length
                                NumNots -= 1
                                ReDim GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(NumNots)
                                For jNot = 0 To NumNots
                                    GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.X = GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.X
                                    ' This top-anchored span is the same as in the TR SAME branch.
                                    GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.Y = CType(PlateTop + (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr(jNot).Start * Common.CommonAtt.Scale), Single)
                                    GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.Width = CType(ScaledTrackwidth, Single)
                                    GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.Height = CType(((TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr(jNot).Ends - TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr(jNot).Start) * Common.CommonAtt.Scale) - (0), Single)
                                Next jNot
                                ' The strip is top-anchored, so the False pair is passed.
                                TransDefects(False, False, Row, Plate, a)
                            End If
                        Else
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.X = CType(PlateLeft + ((TankData.Tank.Row(Row).Plates(Plate).Transverse(a).DistanceX * Common.CommonAtt.Scale) - WidthAjustment), Single)
                            ' Bottom-anchored as in the TR Else branch, so the Y for the same data
                            ' matches the BL SAME case.
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.Y = CType(PlateBottom - (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).Length * Common.CommonAtt.Scale), Single) '' 0 in svg
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.Height = CType(((TankData.Tank.Row(Row).Plates(Plate).Transverse(a).Length * Common.CommonAtt.Scale) - (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).DistanceY * Common.CommonAtt.Scale)), Single)
                            GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.Width = CType(ScaledTrackwidth, Single)

                            If TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr Is Nothing Then
                                '' trans with no nots -> trans from edge to edge
                            Else
                                Dim NumNots As Integer = TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr.Length
                                NumNots -= 1
                                ReDim GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(NumNots)
                                ' A failure inside this loop skips TransDefects for the strip, and the
                                ' outer Catch resets the strip.
                                Try
                                    For jNot = 0 To NumNots
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.X = GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).TransRect.X
                                        ' This uses the same bottom-anchored span formula as the
                                        ' other bottom branches.
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.Y = CType(PlateBottom - (TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr(jNot).Ends * Common.CommonAtt.Scale), Single)
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.Width = CType(ScaledTrackwidth, Single)
                                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a).NotArr(jNot).NotRect.Height = CType(((TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr(jNot).Ends - TankData.Tank.Row(Row).Plates(Plate).Transverse(a).NotsArr(jNot).Start) * Common.CommonAtt.Scale) - (0), Single)
                                    Next jNot
                                Catch ex As Exception
                                    ' Throw without an argument passes the same exception, with
                                    ' its original stack, to the outer Catch.
                                    Throw
                                End Try

                                ' This line is reached only when every span was filled; otherwise
                                ' the outer Catch clears the strip instead.
                                TransDefects(True, True, Row, Plate, a)
                            End If
                        End If
                    Catch ex As Exception
                        ' The reset strip keeps its index in TransArr, so later strips still line
                        ' up with Transverse. The exception does not reach the caller.
                        GraphicsData.DrawData.Row(Row).PlateArr(Plate).TransArr(a) = Nothing
                    End Try
                Next a
            ' Any other reference leaves the TransArr entries as the ReDim created them, so the
            ' strips exist but have default rectangles, no spans and no TransDefects call.
            Case Else
        End Select

    End Sub
 
End Class
