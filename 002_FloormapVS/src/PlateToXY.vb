''' <summary>
''' Converts the track and transverse readings stored for one plate in TankData.Tank into X/Y points
''' with a loss value, written to the shared XYStruct.PatchPlate.Coors array. XYtoTrackDistance is
''' the public entry: it sets the channel spacing from the machine type, then picks a horizontal or
''' vertical, fixed or raster routine and passes the datum corner (TL, TR, BL or BR) through. That
''' routine empties Coors, appends one point per track reading, then passes the next free index to
''' HorTrans or VertTrans, which append one point per transverse reading. Plate bounds, loop
''' counters and scratch values are instance fields that each step overwrites in turn.
''' </summary>
Public Class PlateToXY
    '// These variables are used to hold the global variable count from the tank struct.
    Dim DefectWidth As Integer = CInt(Common.CommonAtt.DefectLength)
    ''' <summary>
    ''' Also captured at construction. It is the gap between the datum edge and track 0, so with
    ''' SideOffset 20 track 0 starts at 20, track 1 at 270 and track 2 at 520.
    ''' </summary>
    Dim SideOffset As Integer = Common.CommonAtt.SideOffset
    ''' <summary>
    ''' Spacing between neighbouring channels inside one band; every XYtoTrackDistance call
    ''' overwrites it before any routine runs, so 16 here is only the starting value.
    ''' </summary>
    Dim ChannelWidth As Integer = 16
    ''' <summary>
    ''' Only HorTrans and VertTrans read this field. The track routines use a literal 250 for track spacing, so
    ''' changing ScanWidth moves only the right-hand and bottom transverse passes.
    ''' </summary>
    Dim ScanWidth As Integer = 250
    Dim PP As New XYStruct
    Dim TW As Integer = 250
    Dim TD As New TankData
    Dim PlateTop As Double = 0
    ''' <summary>
    ''' Set by every routine: the horizontal ones take PlateLength as the right edge and PlateWidth
    ''' as the bottom, the vertical ones swap the two.
    ''' </summary>
    Dim PlateRight As Double
    Dim PlateLeft As Double = 0
    Dim PlateBottom As Double
    ''' <summary>
    ''' Scratch edge of the band being converted; the routines shown write only TrackTop and
    ''' TrackLeft, recomputing them for each point or pass.
    ''' </summary>
    Dim TrackTop As Integer
    Dim TrackBottom As Integer
    Dim TrackLeft As Integer
    Dim TrackRight As Integer
    ''' <summary>
    ''' Per-reading scratch; Channel is held 0-based, the stored channel number minus 1, so stored
    ''' channel 1 becomes 0.
    ''' </summary>
    Dim Loss As Integer
    Dim Distance As Integer
    Dim Channel As Integer
    Dim Track As Integer
    ''' <summary>
    ''' Loop counters live at instance level and are shared by every routine here, so two calls
    ''' running on the same instance at once would overwrite each other's counters.
    ''' </summary>
    Dim TrackLoop As Integer
    Dim TrackDefectLoop As Integer
    Dim TransLoop As Integer
    Dim TransDefectLoop As Integer
    ''' <summary>
    ''' These hold upper bounds (Length - 1), not counts: an empty array gives -1, which makes the
    ''' For loop that uses it run zero times.
    ''' </summary>
    Dim NoOfTracks As Integer
    Dim NoOfDefects As Integer
    Dim NoOfTransDefects As Integer
    ''' <summary>
    ''' Only ever incremented, by all six routines, and never reset in this class, so it totals the
    ''' points produced across every call on this instance.
    ''' </summary>
    Dim Count As Integer = 0
    Dim EvenOrOdd As Integer
    ''' <summary>
    ''' Written by the track routine and read afterwards by HorTrans or VertTrans, so the track
    ''' routine must run first within a call.
    ''' </summary>
    Dim NoOfTransverse As Integer
    ''' <summary>
    ''' Compared with exactly "SAME" and "OPPOSITE"; any other value adds a point that has only its
    ''' Loss set.
    ''' </summary>
    Dim ScanDirection As String
    ''' <summary>
    ''' Fills XYStruct.PatchPlate.Coors with the points of the plate at
    ''' Tank.Row(RowIndex).Plates(PlateIndex). Both indexes must be valid. An exception anywhere
    ''' ends the call at the empty Catch, leaving Coors with whatever it held at that moment.
    ''' </summary>
    Public Sub XYtoTrackDistance(RowIndex As Integer, PlateIndex As Integer, Threshold As Integer)
        '// This sub will handle the conversion of a track and channel reading into XY coordinates on the plate.
        Try
            ' ChannelWidth must be set here before the routines run, since they all read it; an
            ' unknown machine falls back to 16 like FM4T.
            Select Case Common.CommonAtt.MachineUsed
                Case Common.MachineType.FM4T
                    ChannelWidth = 16
                Case Common.MachineType.FM3D
                    ChannelWidth = Common.CommonAtt.NumberOfChannels_3D
                Case Else
                    ChannelWidth = 16
            End Select

            ' The three values are matched as exact strings; a value that matches none of the
            ' cases below calls no routine, so Coors keeps the previous plate's points.
            Dim Orientation As String = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateOrientation
            Dim Datum As String = TankData.Tank.Row(RowIndex).Plates(PlateIndex).TankDatum
            Dim Method As String = TankData.Tank.Row(RowIndex).Plates(PlateIndex).ScanMethod

            ' Within each orientation all four datums call the same routine and pass Datum on, so
            ' the corner only changes the formulas inside that routine.
            Select Case Orientation
                Case "H"
                    Select Case Datum
                        Case "TL"
                            Select Case Method
                                Case "Fixed"
                                    ' fixed plate horizontal first scan left to right - top left start
                                    HFixed(RowIndex, PlateIndex, Threshold, Datum)
                                Case "Raster"
                                    ' raster plate horizontal first scan left to right - top left start
                                    HRaster(RowIndex, PlateIndex, Threshold, Datum)

                            End Select
                        Case "TR"
                            Select Case Method
                                Case "Fixed"
                                    HFixed(RowIndex, PlateIndex, Threshold, Datum)
                                Case "Raster"
                                    HRaster(RowIndex, PlateIndex, Threshold, Datum)

                            End Select
                        Case "BL"
                            Select Case Method
                                Case "Fixed"
                                    HFixed(RowIndex, PlateIndex, Threshold, Datum)

                                Case "Raster"
                                    HRaster(RowIndex, PlateIndex, Threshold, Datum)
                            End Select
                        Case "BR"
                            Select Case Method
                                Case "Fixed"
                                    HFixed(RowIndex, PlateIndex, Threshold, Datum)

                                Case "Raster"
                                    HRaster(RowIndex, PlateIndex, Threshold, Datum)
                            End Select
                    End Select

                ' Vertical plates go to VFixed or VRaster, which swap PlateLength and PlateWidth
                ' between the X and Y axes.
                Case "V"
                    Select Case Datum
                        Case "TL"
                            Select Case Method
                                Case "Fixed"
                                    ' fixed plate vertical first scan left to right - top left start
                                    VFixed(RowIndex, PlateIndex, Threshold, Datum)
                                Case "Raster"
                                    ' raster plate vertical first scan left to right - top left start
                                    VRaster(RowIndex, PlateIndex, Threshold, Datum)
                            End Select
                        Case "TR"
                            Select Case Method
                                Case "Fixed"
                                    VFixed(RowIndex, PlateIndex, Threshold, Datum)
                                Case "Raster"
                                    VRaster(RowIndex, PlateIndex, Threshold, Datum)
                            End Select
                        Case "BL"
                            Select Case Method
                                Case "Fixed"
                                    VFixed(RowIndex, PlateIndex, Threshold, Datum)
                                Case "Raster"
                                    VRaster(RowIndex, PlateIndex, Threshold, Datum)
                            End Select
                        Case "BR"
                            Select Case Method
                                Case "Fixed"
                                    VFixed(RowIndex, PlateIndex, Threshold, Datum)
                                Case "Raster"
                                    VRaster(RowIndex, PlateIndex, Threshold, Datum)
                            End Select
                    End Select
            End Select

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Maps the track readings of a horizontal plate whose tracks all run in one direction: tracks
    ''' are stacked down Y, 250 apart, and Distance runs along X. The points are then passed on to
    ''' HorTrans.
    ''' </summary>
    Private Sub HFixed(RowIndex As Integer, plateIndex As Integer, Threshold As Integer, PlateRef As String)
        Dim defectIndex As Integer = 0 '// Count of number of defects put in to array.
        ' A bound of -1 gives a zero-length array, so this plate's points never mix with an
        ' earlier plate's.
        ReDim XYStruct.PatchPlate.Coors(-1)

        Try
            ' If Track cannot be read the bound falls back to 0, so the loop still runs once for
            ' index 0; the inner Try then sets NoOfDefects to -1 and no point is added.
            NoOfTracks = TankData.Tank.Row(RowIndex).Plates(plateIndex).Track.Length - 1
        Catch ex As Exception
            NoOfTracks = 0
        End Try

        Try
            NoOfTransverse = TankData.Tank.Row(RowIndex).Plates(plateIndex).Transverse.Length - 1
        Catch ex As Exception
            NoOfTransverse = 0
        End Try

        ' On a horizontal plate the length lies along X and the width along Y.
        PlateBottom = TankData.Tank.Row(RowIndex).Plates(plateIndex).PlateWidth
        PlateRight = TankData.Tank.Row(RowIndex).Plates(plateIndex).PlateLength
        For TrackLoop = 0 To NoOfTracks
            Try
                ' A missing DefectArr gives -1, so this track adds no points and the loop moves
                ' on.
                NoOfDefects = TankData.Tank.Row(RowIndex).Plates(plateIndex).Track(TrackLoop).DefectArr.Length - 1
            Catch ex As Exception
                NoOfDefects = -1
            End Try

            For TrackDefectLoop = 0 To NoOfDefects
                Loss = TankData.Tank.Row(RowIndex).Plates(plateIndex).Track(TrackLoop).DefectArr(TrackDefectLoop).Loss
                ' Each call restarts defectIndex at 0, so this ReDim Preserve keeps earlier points
                ' of this plate and cuts off any longer array left by an earlier plate. Coors is
                ' emptied at the start of each call, so a plate with no track or transverse
                ' readings leaves it empty.
                ReDim Preserve XYStruct.PatchPlate.Coors(defectIndex)
                Distance = TankData.Tank.Row(RowIndex).Plates(plateIndex).Track(TrackLoop).DefectArr(TrackDefectLoop).Distance
                ' Converts the 1-based stored channel to the 0-based offset used in the Y formulas
                ' below.
                Channel = TankData.Tank.Row(RowIndex).Plates(plateIndex).Track(TrackLoop).DefectArr(TrackDefectLoop).Channel - 1

                Select Case PlateRef
                    Case "TL"
                        ' fixed plate horizontal first scan left to right - top left start
                        TrackTop = TrackLoop * 250 + SideOffset
                        XYStruct.PatchPlate.Coors(defectIndex).X = Distance - DefectWidth
                        XYStruct.PatchPlate.Coors(defectIndex).Y = TrackTop + ChannelWidth * Channel

                        XYStruct.PatchPlate.Coors(defectIndex).Loss = Loss

                    Case "TR"
                        ' fixed plate horizontal first scan right to left start - top right
                        TrackTop = TrackLoop * 250 + SideOffset
                        ' Distance measured back from the right edge, and 15 - Channel reverses
                        ' the order inside the band: stored channel 1 sits at offset 15 x
                        ' ChannelWidth, stored channel 16 at 0. Example: PlateRight 6000, Distance
                        ' 1200 gives X 4800.
                        XYStruct.PatchPlate.Coors(defectIndex).X = PlateRight - Distance
                        XYStruct.PatchPlate.Coors(defectIndex).Y = TrackTop + ChannelWidth * (15 - Channel)
                        XYStruct.PatchPlate.Coors(defectIndex).Loss = Loss

                    Case "BL"
                        ' fixed plate horizontal first scan left to right - bottom left start
                        TrackTop = PlateBottom - TrackLoop * 250 - SideOffset
                        XYStruct.PatchPlate.Coors(defectIndex).X = Distance - DefectWidth
                        XYStruct.PatchPlate.Coors(defectIndex).Y = TrackTop + ChannelWidth * Channel
                        XYStruct.PatchPlate.Coors(defectIndex).Loss = Loss

                    Case "BR"
                        ' fixed plate horizontal first scan right to left - bottom right start
                        TrackTop = PlateBottom - TrackLoop * 250 - SideOffset
                        XYStruct.PatchPlate.Coors(defectIndex).X = PlateRight - Distance
                        XYStruct.PatchPlate.Coors(defectIndex).Y = TrackTop + ChannelWidth * (15 - Channel)
                        XYStruct.PatchPlate.Coors(defectIndex).Loss = Loss

                End Select
                ' defectIndex is both the next free slot and the number of points written so far.
                defectIndex += 1
                Count += 1
            Next

        Next
        ' Passing defectIndex makes the transverse points follow the track points in the same
        ' array.
        HorTrans(RowIndex, plateIndex, Threshold, PlateRef, defectIndex)
    End Sub
    ''' <summary>
    ''' Like HFixed, but odd-numbered tracks are taken as scanned from the other end: on those
    ''' tracks each datum uses the formulas HFixed gives its left-right partner (TL with TR, BL with
    ''' BR).
    ''' </summary>
    Private Sub HRaster(RowIndex As Integer, plateIndex As Integer, Threshold As Integer, PlateRef As String)
        Dim defectIndex As Integer = 0
        ReDim XYStruct.PatchPlate.Coors(-1)
        Try
            NoOfTracks = TankData.Tank.Row(RowIndex).Plates(plateIndex).Track.Length - 1
        Catch ex As Exception
            NoOfTracks = 0
        End Try

        Try
            NoOfTransverse = TankData.Tank.Row(RowIndex).Plates(plateIndex).Transverse.Length - 1
        Catch ex As Exception
            NoOfTransverse = 0
        End Try

        PlateBottom = TankData.Tank.Row(RowIndex).Plates(plateIndex).PlateWidth
        PlateRight = TankData.Tank.Row(RowIndex).Plates(plateIndex).PlateLength

        For TrackLoop = 0 To NoOfTracks

            Try
                NoOfDefects = TankData.Tank.Row(RowIndex).Plates(plateIndex).Track(TrackLoop).DefectArr.Length - 1
            Catch ex As Exception
                NoOfDefects = -1
            End Try

            ' IEEERemainder gives 0 for even tracks and a nonzero value for odd ones: 1 gives 1, 2
            ' gives 0, 3 gives -1 (3/2 = 1.5 rounds to the even quotient 2). The test below checks
            ' only for non-zero, so the sign does not matter.
            EvenOrOdd = Math.IEEERemainder(TrackLoop, 2)
            If EvenOrOdd <> 0 Then
                For TrackDefectLoop = 0 To NoOfDefects
                    Loss = TankData.Tank.Row(RowIndex).Plates(plateIndex).Track(TrackLoop).DefectArr(TrackDefectLoop).Loss
                    ReDim Preserve XYStruct.PatchPlate.Coors(defectIndex)
                    Distance = TankData.Tank.Row(RowIndex).Plates(plateIndex).Track(TrackLoop).DefectArr(TrackDefectLoop).Distance
                    Channel = TankData.Tank.Row(RowIndex).Plates(plateIndex).Track(TrackLoop).DefectArr(TrackDefectLoop).Channel - 1

                    Select Case PlateRef
                        ' On an odd track a TR plate is mapped as if the pass began at the left
                        ' edge: X = Distance - DefectWidth with channels in stored order.
                        Case "TR"
                            TrackTop = TrackLoop * 250 + SideOffset
                            XYStruct.PatchPlate.Coors(defectIndex).X = Distance - DefectWidth
                            XYStruct.PatchPlate.Coors(defectIndex).Y = TrackTop + ChannelWidth * Channel

                            XYStruct.PatchPlate.Coors(defectIndex).Loss = Loss

                        ' On an odd track a TL plate is mapped from the right edge with channel
                        ' order reversed, as HFixed does for TR.
                        Case "TL"
                            TrackTop = TrackLoop * 250 + SideOffset
                            XYStruct.PatchPlate.Coors(defectIndex).X = PlateRight - Distance
                            XYStruct.PatchPlate.Coors(defectIndex).Y = TrackTop + ChannelWidth * (15 - Channel)
                            XYStruct.PatchPlate.Coors(defectIndex).Loss = Loss

                        Case "BR"
                            TrackTop = PlateBottom - TrackLoop * 250 - SideOffset
                            XYStruct.PatchPlate.Coors(defectIndex).X = Distance - DefectWidth
                            XYStruct.PatchPlate.Coors(defectIndex).Y = TrackTop + ChannelWidth * Channel
                            XYStruct.PatchPlate.Coors(defectIndex).Loss = Loss

                        Case "BL"
                            TrackTop = PlateBottom - TrackLoop * 250 - SideOffset
                            XYStruct.PatchPlate.Coors(defectIndex).X = PlateRight - Distance
                            XYStruct.PatchPlate.Coors(defectIndex).Y = TrackTop + ChannelWidth * (15 - Channel)
                            XYStruct.PatchPlate.Coors(defectIndex).Loss = Loss

                    End Select
                    defectIndex += 1
                    Count += 1
                Next
            Else
                ' Even tracks, track 0 included, use exactly the HFixed formulas for each datum.
                For TrackDefectLoop = 0 To NoOfDefects
                    Loss = TankData.Tank.Row(RowIndex).Plates(plateIndex).Track(TrackLoop).DefectArr(TrackDefectLoop).Loss
                    ReDim Preserve XYStruct.PatchPlate.Coors(defectIndex)
                    Distance = TankData.Tank.Row(RowIndex).Plates(plateIndex).Track(TrackLoop).DefectArr(TrackDefectLoop).Distance
                    Channel = TankData.Tank.Row(RowIndex).Plates(plateIndex).Track(TrackLoop).DefectArr(TrackDefectLoop).Channel - 1

                    Select Case PlateRef
                        Case "TL"
                            TrackTop = TrackLoop * 250 + SideOffset
                            XYStruct.PatchPlate.Coors(defectIndex).X = Distance - DefectWidth
                            XYStruct.PatchPlate.Coors(defectIndex).Y = TrackTop + ChannelWidth * Channel

                            XYStruct.PatchPlate.Coors(defectIndex).Loss = Loss

                        Case "TR"
                            TrackTop = TrackLoop * 250 + SideOffset
                            XYStruct.PatchPlate.Coors(defectIndex).X = PlateRight - Distance
                            XYStruct.PatchPlate.Coors(defectIndex).Y = TrackTop + ChannelWidth * (15 - Channel)
                            XYStruct.PatchPlate.Coors(defectIndex).Loss = Loss

                        Case "BL"
                            TrackTop = PlateBottom - TrackLoop * 250 - SideOffset
                            XYStruct.PatchPlate.Coors(defectIndex).X = Distance - DefectWidth
                            XYStruct.PatchPlate.Coors(defectIndex).Y = TrackTop + ChannelWidth * Channel
                            XYStruct.PatchPlate.Coors(defectIndex).Loss = Loss

                        Case "BR"
                            TrackTop = PlateBottom - TrackLoop * 250 - SideOffset
                            XYStruct.PatchPlate.Coors(defectIndex).X = PlateRight - Distance
                            XYStruct.PatchPlate.Coors(defectIndex).Y = TrackTop + ChannelWidth * (15 - Channel)
                            XYStruct.PatchPlate.Coors(defectIndex).Loss = Loss

                    End Select
                    defectIndex += 1
                    Count += 1
                Next

            End If

        Next
        ' The transverse points are appended after all track points, whatever the track parity.
        HorTrans(RowIndex, plateIndex, Threshold, PlateRef, defectIndex)
    End Sub
    ''' <summary>
    ''' Maps the track readings of a vertical plate: tracks are stacked across X, 250 apart, and
    ''' Distance runs along Y. No DefectWidth is subtracted on these tracks. The points are then
    ''' passed on to VertTrans.
    ''' </summary>
    Private Sub VFixed(RowIndex As Integer, plateIndex As Integer, Threshold As Integer, PlateRef As String)
        Dim defectIndex As Integer = 0 '// Count of number of defects put in to array.
        ReDim XYStruct.PatchPlate.Coors(-1)
        Try
            NoOfTracks = TankData.Tank.Row(RowIndex).Plates(plateIndex).Track.Length - 1
        Catch ex As Exception
            NoOfTracks = 0
        End Try
        Try
            NoOfTransverse = TankData.Tank.Row(RowIndex).Plates(plateIndex).Transverse.Length - 1
        Catch ex As Exception
            NoOfTransverse = 0
        End Try
        ' Vertical plates swap the axes: the length lies along Y (bottom edge) and the width along
        ' X (right edge).
        PlateBottom = TankData.Tank.Row(RowIndex).Plates(plateIndex).PlateLength
        PlateRight = TankData.Tank.Row(RowIndex).Plates(plateIndex).PlateWidth
        For TrackLoop = 0 To NoOfTracks
            Try
                NoOfDefects = TankData.Tank.Row(RowIndex).Plates(plateIndex).Track(TrackLoop).DefectArr.Length - 1
            Catch ex As Exception
                NoOfDefects = -1
            End Try

            TrackTop = TrackLoop * 250 + SideOffset
            For TrackDefectLoop = 0 To NoOfDefects
                Loss = TankData.Tank.Row(RowIndex).Plates(plateIndex).Track(TrackLoop).DefectArr(TrackDefectLoop).Loss
                ReDim Preserve XYStruct.PatchPlate.Coors(defectIndex)
                Distance = TankData.Tank.Row(RowIndex).Plates(plateIndex).Track(TrackLoop).DefectArr(TrackDefectLoop).Distance
                Channel = TankData.Tank.Row(RowIndex).Plates(plateIndex).Track(TrackLoop).DefectArr(TrackDefectLoop).Channel - 1
                ' Loss is stored before the datum Select, so it is set even for a datum not listed
                ' below.
                XYStruct.PatchPlate.Coors(defectIndex).Loss = Loss

                Select Case PlateRef
                    Case "TL"
                        ' Example: SideOffset 20, track 1, stored channel 1 (Channel 0),
                        ' ChannelWidth 16 gives TrackLeft 270 and X 270 + 16 x 15 = 510, so
                        ' channel 1 lies at the far side of the band.
                        TrackLeft = TrackLoop * 250 + SideOffset
                        ' PlateTop and PlateLeft are never assigned after their initialisers, so
                        ' they stay 0 and Y here equals Distance.
                        XYStruct.PatchPlate.Coors(defectIndex).X = TrackLeft + ChannelWidth * (15 - Channel)
                        XYStruct.PatchPlate.Coors(defectIndex).Y = PlateTop + Distance

                    Case "TR"
                        ' Tracks counted in from the right edge. Example: PlateRight 3000, track
                        ' 1, SideOffset 20 gives TrackLeft 2730.
                        TrackLeft = PlateRight - TrackLoop * 250 - SideOffset
                        XYStruct.PatchPlate.Coors(defectIndex).X = TrackLeft + ChannelWidth * (15 - Channel)
                        XYStruct.PatchPlate.Coors(defectIndex).Y = PlateTop + Distance

                    Case "BL"
                        ' From the bottom datums, Distance is measured up from the bottom edge and
                        ' channels run in stored order.
                        TrackLeft = TrackLoop * 250 + SideOffset
                        XYStruct.PatchPlate.Coors(defectIndex).X = TrackLeft + ChannelWidth * Channel
                        XYStruct.PatchPlate.Coors(defectIndex).Y = PlateBottom - Distance

                    Case "BR"
                        TrackLeft = PlateRight - TrackLoop * 250 - SideOffset
                        XYStruct.PatchPlate.Coors(defectIndex).X = TrackLeft + ChannelWidth * Channel
                        XYStruct.PatchPlate.Coors(defectIndex).Y = PlateBottom - Distance

                End Select

                defectIndex += 1
                Count += 1
            Next

        Next
        VertTrans(RowIndex, plateIndex, Threshold, PlateRef, defectIndex)
    End Sub
    ''' <summary>
    ''' Like VFixed, but the formulas differ for odd-numbered tracks; each datum case below spells
    ''' out its own X and Y for both parities.
    ''' </summary>
    Private Sub VRaster(RowIndex As Integer, plateIndex As Integer, Threshold As Integer, PlateRef As String)
        Dim defectIndex As Integer = 0              '// Count of number of defects put in to array.
        ReDim XYStruct.PatchPlate.Coors(-1)
        Try
            NoOfTracks = TankData.Tank.Row(RowIndex).Plates(plateIndex).Track.Length - 1
        Catch ex As Exception
            NoOfTracks = 0
        End Try
        Try
            NoOfTransverse = TankData.Tank.Row(RowIndex).Plates(plateIndex).Transverse.Length - 1
        Catch ex As Exception
            NoOfTransverse = 0
        End Try
        PlateBottom = TankData.Tank.Row(RowIndex).Plates(plateIndex).PlateLength
        PlateRight = TankData.Tank.Row(RowIndex).Plates(plateIndex).PlateWidth
        For TrackLoop = 0 To NoOfTracks
            Try
                NoOfDefects = TankData.Tank.Row(RowIndex).Plates(plateIndex).Track(TrackLoop).DefectArr.Length - 1
            Catch ex As Exception
                NoOfDefects = -1
            End Try

            TrackTop = TrackLoop * 250 + SideOffset
            For TrackDefectLoop = 0 To NoOfDefects
                Loss = TankData.Tank.Row(RowIndex).Plates(plateIndex).Track(TrackLoop).DefectArr(TrackDefectLoop).Loss
                ReDim Preserve XYStruct.PatchPlate.Coors(defectIndex)
                Distance = TankData.Tank.Row(RowIndex).Plates(plateIndex).Track(TrackLoop).DefectArr(TrackDefectLoop).Distance
                Channel = TankData.Tank.Row(RowIndex).Plates(plateIndex).Track(TrackLoop).DefectArr(TrackDefectLoop).Channel - 1
                XYStruct.PatchPlate.Coors(defectIndex).Loss = Loss

                ' Recomputed for every reading although it depends only on TrackLoop, so all
                ' readings of one track fall in the same branch.
                EvenOrOdd = Math.IEEERemainder(TrackLoop, 2)
                If EvenOrOdd <> 0 Then
                    Select Case PlateRef
                        ' On an odd track a BL plate uses the formulas VFixed uses for TL:
                        ' Distance down from the top, channel order reversed.
                        Case "BL"
                            TrackLeft = TrackLoop * 250 + SideOffset
                            XYStruct.PatchPlate.Coors(defectIndex).X = TrackLeft + ChannelWidth * (15 - Channel)
                            XYStruct.PatchPlate.Coors(defectIndex).Y = PlateTop + Distance

                        ' On an odd track a BR plate uses the formulas VFixed uses for TR.
                        Case "BR"
                            TrackLeft = PlateRight - TrackLoop * 250 - SideOffset
                            XYStruct.PatchPlate.Coors(defectIndex).X = TrackLeft + ChannelWidth * (15 - Channel)
                            XYStruct.PatchPlate.Coors(defectIndex).Y = PlateTop + Distance

                        ' On an odd track a TL plate uses the formulas VFixed uses for BL:
                        ' Distance up from the bottom edge, channels in stored order.
                        Case "TL"
                            TrackLeft = TrackLoop * 250 + SideOffset
                            XYStruct.PatchPlate.Coors(defectIndex).X = TrackLeft + ChannelWidth * Channel
                            XYStruct.PatchPlate.Coors(defectIndex).Y = PlateBottom - Distance

                        Case "TR"
                            ' On an odd track a TR plate counts tracks in from the right edge with
                            ' channels in stored order, and Y is Distance from the top.
                            TrackLeft = PlateRight - TrackLoop * 250 - SideOffset
                            XYStruct.PatchPlate.Coors(defectIndex).X = TrackLeft + ChannelWidth * Channel
                            XYStruct.PatchPlate.Coors(defectIndex).Y = PlateTop + Distance
                    End Select
                Else
                    Select Case PlateRef
                        ' Even tracks, track 0 included: TL, TR and BL match VFixed.
                        Case "TL"
                            TrackLeft = TrackLoop * 250 + SideOffset
                            XYStruct.PatchPlate.Coors(defectIndex).X = TrackLeft + ChannelWidth * (15 - Channel)
                            XYStruct.PatchPlate.Coors(defectIndex).Y = PlateTop + Distance

                        Case "TR"
                            TrackLeft = PlateRight - TrackLoop * 250 - SideOffset
                            XYStruct.PatchPlate.Coors(defectIndex).X = TrackLeft + ChannelWidth * (15 - Channel)
                            XYStruct.PatchPlate.Coors(defectIndex).Y = PlateTop + Distance

                        Case "BL"
                            TrackLeft = TrackLoop * 250 + SideOffset
                            XYStruct.PatchPlate.Coors(defectIndex).X = TrackLeft + ChannelWidth * Channel
                            XYStruct.PatchPlate.Coors(defectIndex).Y = PlateBottom - Distance

                        Case "BR"
                            ' On an even track a BR plate counts tracks in from the right edge
                            ' with channels in stored order, and Y is Distance from the top edge.
                            TrackLeft = PlateRight - TrackLoop * 250 - SideOffset
                            XYStruct.PatchPlate.Coors(defectIndex).X = TrackLeft + ChannelWidth * Channel
                            XYStruct.PatchPlate.Coors(defectIndex).Y = PlateTop + Distance

                    End Select
                End If
                defectIndex += 1
                Count += 1
            Next

        Next
        VertTrans(RowIndex, plateIndex, Threshold, PlateRef, defectIndex)
    End Sub
    ''' <summary>
    ''' Appends the transverse readings of a horizontal plate. Each transverse band is placed along
    ''' X by its DistanceX, and Distance runs along Y; ScanDirection picks which edge Distance is
    ''' measured from. DefectCount must be the number of points already in Coors.
    ''' </summary>
    Private Sub HorTrans(RowIndex As Integer, plateIndex As Integer, Threshold As Integer, PlateRef As String, ByVal DefectCount As Integer)

        ' NoOfTransverse comes from the track routine that called this one.
        For TransLoop = 0 To NoOfTransverse
            Try
                ' A failed read falls back to 0, not -1, so the inner loop below still runs once
                ' for index 0.
                NoOfTransDefects = TankData.Tank.Row(RowIndex).Plates(plateIndex).Transverse(TransLoop).DefectArr.Length - 1
            Catch ex As Exception
                NoOfTransDefects = 0
            End Try
            ' PlateBottom and PlateRight are reloaded from PlateWidth and PlateLength on every
            ' pass, the same values the calling routine set.
            PlateBottom = TankData.Tank.Row(RowIndex).Plates(plateIndex).PlateWidth
            PlateRight = TankData.Tank.Row(RowIndex).Plates(plateIndex).PlateLength
            ' Read outside any Try: if Transverse cannot be read this throws, ending the call at
            ' the entry point with the track points already in Coors.
            ScanDirection = TankData.Tank.Row(RowIndex).Plates(plateIndex).Transverse(TransLoop).ScanDirection
            For TransDefectLoop = 0 To NoOfTransDefects
                ' Grows Coors by one slot at DefectCount, keeping every earlier point.
                ReDim Preserve XYStruct.PatchPlate.Coors(DefectCount)
                Loss = TankData.Tank.Row(RowIndex).Plates(plateIndex).Transverse(TransLoop).DefectArr(TransDefectLoop).Loss
                ReDim Preserve XYStruct.PatchPlate.Coors(DefectCount)
                Distance = TankData.Tank.Row(RowIndex).Plates(plateIndex).Transverse(TransLoop).DefectArr(TransDefectLoop).Distance
                Channel = TankData.Tank.Row(RowIndex).Plates(plateIndex).Transverse(TransLoop).DefectArr(TransDefectLoop).Channel - 1
                Select Case PlateRef
                    Case "TL"
                        XYStruct.PatchPlate.Coors(DefectCount).Loss = Loss
                        ' From a left datum, DistanceX is the band's left edge. SAME measures
                        ' Distance down from the top with channels in stored order; OPPOSITE
                        ' measures it up from the bottom with channel order reversed.
                        TrackLeft = TankData.Tank.Row(RowIndex).Plates(plateIndex).Transverse(TransLoop).DistanceX
                        Select Case ScanDirection
                            Case "SAME"
                                XYStruct.PatchPlate.Coors(DefectCount).Y = Distance
                                XYStruct.PatchPlate.Coors(DefectCount).X = TrackLeft + ChannelWidth * Channel
                            Case "OPPOSITE"
                                XYStruct.PatchPlate.Coors(DefectCount).Y = PlateBottom - Distance
                                XYStruct.PatchPlate.Coors(DefectCount).X = TrackLeft + ChannelWidth * (15 - Channel)
                        End Select

                    Case "TR"
                        XYStruct.PatchPlate.Coors(DefectCount).Loss = Loss
                        ' From a right datum, DistanceX is measured in from the right edge and
                        ' ScanWidth is taken off to reach the band's left edge. Example:
                        ' PlateRight 6000, DistanceX 1000, ScanWidth 250 gives TrackLeft 4750;
                        ' stored channel 3 (Channel 2) under SAME gives X 4782.
                        TrackLeft = PlateRight - TankData.Tank.Row(RowIndex).Plates(plateIndex).Transverse(TransLoop).DistanceX - ScanWidth
                        Select Case ScanDirection
                            Case "SAME"
                                XYStruct.PatchPlate.Coors(DefectCount).Y = Distance
                                XYStruct.PatchPlate.Coors(DefectCount).X = TrackLeft + ChannelWidth * Channel
                            Case "OPPOSITE"
                                XYStruct.PatchPlate.Coors(DefectCount).Y = PlateBottom - Distance
                                XYStruct.PatchPlate.Coors(DefectCount).X = TrackLeft + ChannelWidth * (15 - Channel)
                        End Select

                    Case "BL"
                        XYStruct.PatchPlate.Coors(DefectCount).Loss = Loss
                        ' From a bottom datum the edges are swapped: SAME measures Distance up
                        ' from the bottom and OPPOSITE down from the top.
                        TrackLeft = TankData.Tank.Row(RowIndex).Plates(plateIndex).Transverse(TransLoop).DistanceX
                        Select Case ScanDirection
                            Case "SAME"
                                XYStruct.PatchPlate.Coors(DefectCount).Y = PlateBottom - Distance
                                XYStruct.PatchPlate.Coors(DefectCount).X = TrackLeft + ChannelWidth * Channel
                            Case "OPPOSITE"
                                XYStruct.PatchPlate.Coors(DefectCount).Y = Distance
                                XYStruct.PatchPlate.Coors(DefectCount).X = TrackLeft + ChannelWidth * (15 - Channel)
                        End Select

                    Case "BR"
                        XYStruct.PatchPlate.Coors(DefectCount).Loss = Loss
                        TrackLeft = PlateRight - TankData.Tank.Row(RowIndex).Plates(plateIndex).Transverse(TransLoop).DistanceX - ScanWidth
                        Select Case ScanDirection
                            Case "SAME"
                                XYStruct.PatchPlate.Coors(DefectCount).Y = PlateBottom - Distance
                                XYStruct.PatchPlate.Coors(DefectCount).X = TrackLeft + ChannelWidth * Channel
                            Case "OPPOSITE"
                                XYStruct.PatchPlate.Coors(DefectCount).Y = Distance
                                XYStruct.PatchPlate.Coors(DefectCount).X = TrackLeft + ChannelWidth * (15 - Channel)
                        End Select
                End Select
                ' DefectCount is passed ByVal, so the caller never sees this count; the length of
                ' Coors is the result.
                DefectCount += 1
                Count += 1
            Next

        Next
    End Sub
    ''' <summary>
    ''' Appends the transverse readings of a vertical plate. Each band is placed along Y by its
    ''' DistanceX, and Distance runs along X, with DefectWidth subtracted when measured from the
    ''' left. DefectCount must be the number of points already in Coors.
    ''' </summary>
    Private Sub VertTrans(RowIndex As Integer, plateIndex As Integer, Threshold As Integer, PlateRef As String, DefectCount As Integer)
        For TransLoop = 0 To NoOfTransverse
            Try
                NoOfTransDefects = TankData.Tank.Row(RowIndex).Plates(plateIndex).Transverse(TransLoop).DefectArr.Length - 1
            Catch ex As Exception
                NoOfTransDefects = 0
            End Try
            ScanDirection = TankData.Tank.Row(RowIndex).Plates(plateIndex).Transverse(TransLoop).ScanDirection
            ' Same axis swap as the vertical track routines: PlateLength is the bottom edge,
            ' PlateWidth the right.
            PlateBottom = TankData.Tank.Row(RowIndex).Plates(plateIndex).PlateLength
            PlateRight = TankData.Tank.Row(RowIndex).Plates(plateIndex).PlateWidth
            For TransDefectLoop = 0 To NoOfTransDefects
                ReDim Preserve XYStruct.PatchPlate.Coors(DefectCount)
                Loss = TankData.Tank.Row(RowIndex).Plates(plateIndex).Transverse(TransLoop).DefectArr(TransDefectLoop).Loss
                ReDim Preserve XYStruct.PatchPlate.Coors(DefectCount)
                Distance = TankData.Tank.Row(RowIndex).Plates(plateIndex).Transverse(TransLoop).DefectArr(TransDefectLoop).Distance
                Channel = TankData.Tank.Row(RowIndex).Plates(plateIndex).Transverse(TransLoop).DefectArr(TransDefectLoop).Channel - 1
                Select Case PlateRef
                    Case "TL"
                        XYStruct.PatchPlate.Coors(DefectCount).Loss = Loss
                        ' From a top datum DistanceX is the band's top edge. SAME measures X from
                        ' the left less DefectWidth with channels in stored order; OPPOSITE
                        ' measures back from the right with channel order reversed.
                        TrackTop = TankData.Tank.Row(RowIndex).Plates(plateIndex).Transverse(TransLoop).DistanceX
                        Select Case ScanDirection
                            Case "SAME"
                                XYStruct.PatchPlate.Coors(DefectCount).X = PlateLeft + Distance - DefectWidth
                                XYStruct.PatchPlate.Coors(DefectCount).Y = TrackTop + ChannelWidth * Channel
                            Case "OPPOSITE"
                                XYStruct.PatchPlate.Coors(DefectCount).X = PlateRight - Distance
                                XYStruct.PatchPlate.Coors(DefectCount).Y = TrackTop + ChannelWidth * (15 - Channel)
                        End Select


                    Case "TR"
                        XYStruct.PatchPlate.Coors(DefectCount).Loss = Loss
                        ' For TR the directions swap: SAME measures X back from the right edge,
                        ' OPPOSITE from the left.
                        TrackTop = TankData.Tank.Row(RowIndex).Plates(plateIndex).Transverse(TransLoop).DistanceX
                        Select Case ScanDirection
                            Case "SAME"
                                XYStruct.PatchPlate.Coors(DefectCount).X = PlateRight - Distance
                                XYStruct.PatchPlate.Coors(DefectCount).Y = TrackTop + ChannelWidth * (15 - Channel)
                            Case "OPPOSITE"
                                XYStruct.PatchPlate.Coors(DefectCount).X = PlateLeft + Distance - DefectWidth
                                XYStruct.PatchPlate.Coors(DefectCount).Y = TrackTop + ChannelWidth * Channel
                        End Select


                    Case "BL"
                        XYStruct.PatchPlate.Coors(DefectCount).Loss = Loss
                        ' From a bottom datum, DistanceX is measured up from the bottom and
                        ' ScanWidth taken off to reach the band's top edge. Example: PlateBottom
                        ' 8000, DistanceX 500, ScanWidth 250 gives TrackTop 7250.
                        TrackTop = PlateBottom - TankData.Tank.Row(RowIndex).Plates(plateIndex).Transverse(TransLoop).DistanceX - ScanWidth
                        Select Case ScanDirection
                            Case "SAME"
                                XYStruct.PatchPlate.Coors(DefectCount).X = PlateLeft + Distance - DefectWidth
                                XYStruct.PatchPlate.Coors(DefectCount).Y = TrackTop + ChannelWidth * Channel
                            Case "OPPOSITE"
                                XYStruct.PatchPlate.Coors(DefectCount).X = PlateRight - Distance
                                XYStruct.PatchPlate.Coors(DefectCount).Y = TrackTop + ChannelWidth * (15 - Channel)
                        End Select


                    Case "BR"
                        XYStruct.PatchPlate.Coors(DefectCount).Loss = Loss
                        ' BR combines the bottom-edge band position with TR's directions: SAME
                        ' measures X from the right.
                        TrackTop = PlateBottom - TankData.Tank.Row(RowIndex).Plates(plateIndex).Transverse(TransLoop).DistanceX - ScanWidth
                        Select Case ScanDirection
                            Case "SAME"
                                XYStruct.PatchPlate.Coors(DefectCount).X = PlateRight - Distance
                                XYStruct.PatchPlate.Coors(DefectCount).Y = TrackTop + ChannelWidth * (15 - Channel)
                            Case "OPPOSITE"
                                XYStruct.PatchPlate.Coors(DefectCount).X = PlateLeft + Distance - DefectWidth
                                XYStruct.PatchPlate.Coors(DefectCount).Y = TrackTop + ChannelWidth * Channel
                        End Select
                End Select
                ' As in HorTrans, the count stays local; the grown Coors array carries the result
                ' back.
                DefectCount += 1
                Count += 1
            Next
        Next
    End Sub
End Class
