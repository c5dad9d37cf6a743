Option Explicit On

Partial Public Class FillGraphicData

    ''' <summary>Fills in the defect locations for the annular plates.</summary>
    Private Sub FillAnnularDefectCoordinates()
        ' Procedure:        FillAnnularDefectCoordinates
        ' Purpose      : Fills in the defect locations for the annular plates by some kind of loop
        ' Change History 
        ' Date         Reason for change
        ' 03/09/2016   Added header information.
        ' 08/29/2019   Declares are local, added try/catch
        ' ======================================================================================================
        Dim StartCorner As Integer

        ' step through the array of annular plates
        For AnnPIndex = 0 To TankData.Annular_tracks.Annular.Length - 1
            ' add data for valid plates
            If TankData.Annular_tracks.Annular(AnnPIndex).Annular_track IsNot Nothing Then
                ' An exception on one track skips the remaining tracks of this plate, but the loop
                ' still moves on to the next plate.
                Try ' step through the tracks
                    For Indexes = 0 To TankData.Annular_tracks.Annular(AnnPIndex).Annular_track.Length - 1
                        ' add data for each track
                        StartCorner = TankData.Annular_tracks.Annular(AnnPIndex).StartCorner
                        Call FillAnnularDefectCoordinates(AnnPIndex, Indexes, StartCorner)
                    Next
                Catch ex As Exception
                End Try
            End If
        Next AnnPIndex
        StartCorner = 0
    End Sub

    ' Work out where the defects are on each track on each plate
    ''' <summary>Locates the defects in the display array. </summary>
    Private Sub FillDefectCoordinates()
        ' Procedure:    FillDefectCoordinates
        ' Modified: 01/14/2010   added checks to ensure that defects got drawn if reading had zero indications
        ' 03/09/2016   Added header information.
        ' ======================================================================================================

        Dim Tank_Row As Integer
        Dim Plate As Integer
        Dim Track As Integer
        Dim sTankDatum As String
        Dim sPlateOrientation As String
        Dim sScanMethod As String

        ' This outer Try makes a failure on one row skip that row's remaining plates only.
        For Tank_Row = 0 To TankData.Tank.Row.Length - 1
            Try
                For Plate = 0 To TankData.Tank.Row(Tank_Row).Plates.Length - 1
                    ' If the plate has tracks, then... 
                    If TankData.Tank.Row(Tank_Row).Plates(Plate).Track IsNot Nothing Then
                        ' If TankDatum, PlateOrientation or ScanMethod cannot be read, the
                        ' exception lands here and skips the remaining tracks of this plate.
                        Try
                            ' ... for each track on this plate... 
                            For Track = 0 To TankData.Tank.Row(Tank_Row).Plates(Plate).Track.Length - 1
                                ' These values are plate-level but are read again for each track,
                                ' just before each call.
                                sTankDatum = TankData.Tank.Row(Tank_Row).Plates(Plate).TankDatum.ToString()
                                sPlateOrientation = TankData.Tank.Row(Tank_Row).Plates(Plate).PlateOrientation.ToString()

                                sScanMethod = TankData.Tank.Row(Tank_Row).Plates(Plate).ScanMethod.ToString()

                                Call FillDefectCoordinates(Tank_Row, Plate, Track, sTankDatum, sPlateOrientation, sScanMethod)
                            Next
                        Catch ex As Exception

                        End Try
                    End If
                Next
            Catch ex As Exception

            End Try
        Next

        sTankDatum = Nothing
        sPlateOrientation = Nothing
        sScanMethod = Nothing
    End Sub

    ''' <summary>
    ''' GraphicsData track and plate rectangles must already be laid out, because every defect
    ''' position is measured from them.
    ''' </summary>
    Private Sub FillAnnularDefectCoordinates(Plate As Integer, Track As Integer, ScanMethod As Integer)
        Dim DistanceFromStart As Double
        Dim PosInString As Integer
        Dim rowStart As Double
        Dim colStart As Double
        Dim Nots As Integer
        Dim DistanceFromEdgeOfDataBlock As Double
        Dim DefectHalfLength As Double
        Dim defectLen As Double
        Dim DefectRowHeight As Double
        Dim ArrSize As Integer
        Dim NotsStart As Integer
        Dim NotsLen As Integer
        Dim RowOffset As Double
        Dim RowAdjustment As Double
        Dim DefectsOnTrack As Double
        Dim DefectID As Integer

        DefectHalfLength = Common.CommonAtt.DefectLength / 2.0#

        defectLen = Common.CommonAtt.DefectLength

        ' Each defect spans NumberOfChannelsToConsume channel widths. For example, width 2 over 3
        ' channels gives a row height of 6.
        DefectRowHeight = Common.CommonAtt.DefectWidth * Common.CommonAtt.NumberOfChannelsToConsume
        RowAdjustment = 0
        ' RowAdjustment only becomes non-zero when the plate has a data-width offset and
        ' MachineUsed is not 0. It comes out negative. For example, offset 10 over
        ' DefectWidthinMM_3D 5 gives RowOffset 2, and with a row height of 6 that makes
        ' RowAdjustment -12.
        If (TankData.Annular_tracks.Annular(Plate).FloormapDataWidthOffset > 0 And Common.CommonAtt.MachineUsed <> 0) Then
            RowOffset = TankData.Annular_tracks.Annular(Plate).FloormapDataWidthOffset / Common.CommonAtt.DefectWidthinMM_3D
            RowAdjustment = RowAdjustment - (RowOffset * DefectRowHeight)
        End If

        Try
            ' A track with no defect array keeps whatever TrackDefect it already had.
            If TankData.Annular_tracks.Annular(Plate).Annular_track(Track).DefectArr Is Nothing Then
                ArrSize = 0
                Exit Sub
            End If
            ' test if track data exists
            ArrSize = TankData.Annular_tracks.Annular(Plate).Annular_track(Track).DefectArr.Length
            ' ReDim without Preserve discards any earlier defects for this track. Entries below
            ' the loss threshold stay as ReDim created them, so the array can be longer than the
            ' number of drawn defects.
            ReDim GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).TrackDefect(ArrSize - 1)

            Dim RowNum As Double
            Dim RowStartAddr As Double
            Dim RowEndAddr As Double
            Dim ColStartAddr As Double
            Dim PlateRowEndAddr As Double

            Try
                ' A track with no NotsArr entries falls back to zero start and length instead of
                ' aborting the track.
                NotsLen = TankData.Annular_tracks.Annular(Plate).Annular_track(Track).NotsArr(0).Ends
                NotsStart = TankData.Annular_tracks.Annular(Plate).Annular_track(Track).NotsArr(0).Start
                NotsLen = NotsLen - NotsStart
            Catch ex As Exception
                NotsStart = 0
                NotsLen = 0
            End Try

            Dim NotsWidth As Integer
            NotsWidth = CType(NotsLen * Common.CommonAtt.Scale, Integer)

            'RowStartAddr for the annular plates is slightly different from the regular plates. Everything
            ' else relies on the top left corner in screen coordinates being 0,0, but the rect.top value used
            ' by graphicsdata.drawdata is a remnant of when Data on graph actually went flat along the row and
            ' text went down the side of the graph. Thus with annular plate row start is actually a height.
            ' The other thing to worry abot is that the annular plates draw their defect rectangles depending on
            ' which corner the scanning starts from. We can adjust things with LeftRow RightRow etc so long as
            ' we get what we think of as the leftRow and RightRow recorded in Rect.Bottom and Rect.Height in
            ' graphicsdata.DrawData
            'Start with both as TrackArr.Rect.Top - Height which is the leftRow
            ' Rect s here are in pixels
            RowStartAddr = GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).Rect.Top - GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).Rect.Height
            ColStartAddr = GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).Rect.Right
            ColStartAddr = GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).Rect.Left
            RowEndAddr = GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).Rect.Top

            ColStartAddr = GraphicsData.DrawData.Annular_data(Plate).PlateRect.Bottom
            ColStartAddr = GraphicsData.DrawData.Annular_data(Plate).PlateRect.Right
            ColStartAddr = GraphicsData.DrawData.Annular_data(Plate).PlateRect.Left
            PlateRowEndAddr = GraphicsData.DrawData.Annular_data(Plate).PlateRect.Top

            ' Only start corners 2 and 3 place defects. For any other corner the TrackDefect array
            ' keeps the entries ReDim gave it.
            Select Case TankData.Annular_tracks.Annular(Plate).StartCorner
                Case 2
                    For DefectsOnTrack = 0 To ArrSize - 1
                        DistanceFromStart = TankData.Annular_tracks.Annular(Plate).Annular_track(Track).DefectArr(DefectsOnTrack).Distance
                        DistanceFromEdgeOfDataBlock = DistanceFromStart + 7.5 '(smallest resolution)
                        PosInString = TankData.Annular_tracks.Annular(Plate).Annular_track(Track).DefectArr(DefectsOnTrack).Channel
                        Nots = TankData.Annular_tracks.Annular(Plate).Annular_track(Track).DefectArr(DefectsOnTrack).Loss

                        'get the start of the nearest Data Block to draw onto
                        rowStart = DistanceFromEdgeOfDataBlock * Common.CommonAtt.Scale

                        ' Only a metal loss of 20 or more gets a rectangle.
                        If Nots >= 20 Then
                            GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).TrackDefect(DefectsOnTrack).Loss = Nots
                            GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).TrackDefect(DefectsOnTrack).Channel = PosInString
                            GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).TrackDefect(DefectsOnTrack).DefectID = DefectID

                            GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).TrackDefect(DefectsOnTrack).Rect.X = CType(rowStart, Single)

                            If (Common.CommonAtt.MachineUsed = 0) Then
                                ' Channels count upward from the track's top edge. Channel 0 fills
                                ' the band just above RowEndAddr. With RowEndAddr 200, row height
                                ' 6 and channel 3, Y is 176.
                                colStart = RowEndAddr - (DefectRowHeight * (PosInString + 1))
                            Else
                                ' Subtracting the halved negative adjustment moves the rectangle
                                ' down by half of it. With RowAdjustment -12, RowEndAddr 200, row
                                ' height 6 and channel 3, Y is 200 - 18 + 6 = 188.
                                colStart = RowEndAddr - (DefectRowHeight * PosInString) - (RowAdjustment / 2.0#)
                            End If

                            GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).TrackDefect(DefectsOnTrack).Rect.Y = CType(colStart, Single) 'track height along Y-axis

                            GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).TrackDefect(DefectsOnTrack).Rect.Width = CType(defectLen, Single)
                            GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).TrackDefect(DefectsOnTrack).Rect.Height = CType(DefectRowHeight, Single)

                            ' This keeps a defect at least one pixel wide and high, so it stays
                            ' visible when the scale shrinks it below that.
                            If GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).TrackDefect(DefectsOnTrack).Rect.Width < 1 Then
                                GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).TrackDefect(DefectsOnTrack).Rect.Width = 1
                            End If
                            If GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).TrackDefect(DefectsOnTrack).Rect.Height < 1 Then
                                GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).TrackDefect(DefectsOnTrack).Rect.Height = 1
                            End If

                        End If
                    Next
                Case 3
                    For DefectsOnTrack = 0 To ArrSize - 1
                        DistanceFromStart = TankData.Annular_tracks.Annular(Plate).Annular_track(Track).DefectArr(DefectsOnTrack).Distance
                        DistanceFromEdgeOfDataBlock = DistanceFromStart + 7.5 '(smallest resolution)
                        PosInString = TankData.Annular_tracks.Annular(Plate).Annular_track(Track).DefectArr(DefectsOnTrack).Channel
                        Nots = TankData.Annular_tracks.Annular(Plate).Annular_track(Track).DefectArr(DefectsOnTrack).Loss

                        'get the start of the nearest Data Block to draw onto
                        rowStart = DistanceFromEdgeOfDataBlock * Common.CommonAtt.Scale

                        If Nots >= 20 Then
                            GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).TrackDefect(DefectsOnTrack).Loss = Nots
                            GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).TrackDefect(DefectsOnTrack).Channel = PosInString
                            GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).TrackDefect(DefectsOnTrack).DefectID = DefectID

                            GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).TrackDefect(DefectsOnTrack).Rect.X = CType(rowStart, Single)

                            If (Common.CommonAtt.MachineUsed = 0) Then
                                ' Channels count downward from Top - Height, so the rectangle for
                                ' channel n starts n + 1 rows past that point.
                                colStart = RowStartAddr + (DefectRowHeight * (PosInString + 1))
                            Else
                                ' Adding the halved negative adjustment moves the rectangle up,
                                ' the opposite way to corner 2, because channels are counted from
                                ' the other edge.
                                colStart = RowStartAddr + (DefectRowHeight * (PosInString + 1)) + (RowAdjustment / 2.0#)
                            End If


                            GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).TrackDefect(DefectsOnTrack).Rect.Y = CType(colStart, Single) 'track height along Y-axis

                            GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).TrackDefect(DefectsOnTrack).Rect.Width = CType(defectLen, Single)
                            GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).TrackDefect(DefectsOnTrack).Rect.Height = CType(DefectRowHeight, Single)

                            If GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).TrackDefect(DefectsOnTrack).Rect.Width < 1 Then
                                GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).TrackDefect(DefectsOnTrack).Rect.Width = 1
                            End If
                            If GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).TrackDefect(DefectsOnTrack).Rect.Height < 1 Then
                                GraphicsData.DrawData.Annular_data(Plate).TrackArr(Track).TrackDefect(DefectsOnTrack).Rect.Height = 1
                            End If

                        End If
                    Next
            End Select
        Catch ex As Exception
            ' An exception partway through leaves the defects already placed on this track in
            ' place and skips the rest.
            ArrSize = 0
        End Try
    End Sub

End Class
