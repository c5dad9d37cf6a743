' Converts the reading rows of the shared TrackData array into TankData entries for one normal
' track (FillNormalTracks) or one 3D transverse track (FillTransverseTracks3D) of a plate. Rows
' from index 16 hold readings, with a distance in column 0 and channel depths in later columns,
' while lower rows supply single values taken from column 2. Both methods walk the readings in
' blocks whose size GetDeepDefectLength returns, add a gap to NotsArr where the distance after a
' block jumps, and reduce each channel's block readings through Single_defect_check to one loss,
' keeping losses at or above Common.CommonAtt.importThreshold in DefectArr. The caller must load
' TrackData for the track before each call. The methods also share MachineName and
' Common.CommonAtt counters, and the transverse fill reads Track(1).Overlap and rewrites
' TrackData(2)(2).
Imports MilaBex
Imports Newtonsoft.Json
Imports System.Runtime.InteropServices
Imports System.Net.Sockets
Imports System.Messaging

Partial Public Class GetNewData

    ''' <summary>
    ''' Rebuilds the gap list, the defect list and the length of normal track TrackNo. The whole
    ''' body sits in one Try with an empty Catch, so any error ends the method quietly and keeps
    ''' whatever was written before it.
    ''' </summary>
    Private Sub FillNormalTracks(row As Integer, Plate As Integer, TrackNo As Integer, FromDatum As Boolean, TDcountReturn As Integer)
        Try
            ' In the non-datum branch this value is written as the Type of each defect.
            MachineName = "VS"
            Dim NotNumber As Integer
            ' Resetting both arrays means nothing from an earlier fill of this track survives.
            ' NotsArr(0) is then filled as the lead gap, which runs from 0 to a distance chosen
            ' below.
            ReDim TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).DefectArr(0)
            Dim LastDist As Single = 0
            Dim TDcount As Integer = CType(TrackData(3)(2), Integer)
            Dim DeepScount_3 As Integer = 16 'Initial index position in the TrackArr first 15 elements on each track
            ' DefDistance always holds the distance of the first row of the block being examined
            ' and becomes the Distance of every defect found in that block.
            Dim DefDistance As Integer = CType(TrackData(16)(0), Integer) 'the distance of the first defect on each track in TrackArr
            ReDim TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).DefectArr(0)
            ReDim TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(0)
            Dim StatLossPlate As Integer = CType(TrackData(1)(2), Integer)

            Dim outerLoopCounter As Integer
            Dim TotalLength As Integer = CType(TrackData(3)(2), Integer)

            ' LastDist stays 0 in this method, so subtracting it leaves each distance unchanged.
            ' For a raster scan, an even track ends its lead gap at the first reading's distance
            ' and an odd track ends it at the last row's distance. If that last row cannot be
            ' read, for example because TrackData is empty and the index is -1, the value falls
            ' back to 140.
            If TankData.Tank.Row(row).Plates(Plate).ScanMethod = "Raster" Then
                ' IEEERemainder gives 0 only for even values. For example, TrackNo 4 gives 0, and
                ' TrackNo 3 gives -1 because 3/2 rounds to 2.
                If Math.IEEERemainder(TrackNo, 2.0) = 0 Then
                    TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(0).Ends = CType(DefDistance - LastDist, Integer)   'the distance of the first defect on each track in TrackArr instead of track length
                Else
                    Dim last_distance As Integer
                    Dim trackDataIndex As Integer = TrackData.Length
                    Try
                        last_distance = CType(TrackData(trackDataIndex - 1)(0), Integer)
                    Catch ex As Exception
                        last_distance = 140
                        Exit Try 'used when the last distance of the track cannot be read
                    End Try
                    TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(0).Ends = CType(last_distance - LastDist, Integer)
                End If
            Else
                TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(0).Ends = CType(DefDistance - LastDist, Integer)
            End If
            ' NotNumber is still 0 here, so the lead gap always has ID 0. TrackNumber is
            ' one-based.
            TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(0).Start = 0
            TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(0).TrackNumber = (TrackNo + 1)
            TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(0).ID = NotNumber
            TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NoOfReadings = TDcountReturn
            TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).IsVirtual = False
            Dim DeepLength As Integer
            Dim testingone21 As Integer = 0
            Dim testingtwo21 As Integer = 0


            Dim testing As Integer = 0
            Dim testing15mm As Integer = 0


            Dim tempDepth As Integer
            Dim MaxThickness As Integer
            'Different min if top or internal LF
            Dim MinThickness As Integer
            Dim DefectLength As Integer = 0
            Dim OriginalDefectLength As Integer = 0
            Dim deepScount As Integer = 0
            Dim CurrentDefectArraypos As Integer = 0
            Dim i As Integer
            Dim i2 As Integer
            Dim i3 As Integer
            Dim blankReadings As Integer = 0
            Dim zeros As Integer = 0
            Dim rsCount As Integer = 0
            Dim ThicknessCount As Integer = 0
            Dim DefectLengthend As Integer
            Dim fifteen_mm_readings As Integer

            Dim NotLength As Integer
            Dim fifteen_mm_defects_removed As Integer
            Dim MinSum As Integer
            Dim MinCount As Integer
            Dim MinLoss As Integer

            fifteen_mm_readings = 0
            ' In the datum branch the distances are expected to grow along the rows. Here a gap is
            ' a rise of more than 15 after a block, and the track length is taken from the last
            ' row reached.
            If FromDatum Then
                Dim ArrayLength As Integer = TrackData.Length

                'Arrays
                ReDim TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).DefectArr(Common.CommonAtt.no_defects_in_plate_temp)

                ' Counts the defect entries written so far. DefectArr holds
                ' no_defects_in_plate_temp + 1 entries, and a write past that throws into the
                ' outer Catch, which ends the method.
                Dim NO_of_defects As Integer = 0
                'Array Loop
                For i = 16 To ArrayLength Step 1
                    ' The DeepLength rows starting at DeepScount_3 form one block, reported at the
                    ' first row's distance (DefDistance). Zero means no block starts here (a row
                    ' whose distance is not a whole number), so the scan and i move on one row,
                    ' the next block is looked for at that row and the row is counted in
                    ' blankReadings. Past the last row the scan ends.
                    DeepLength = GetDeepDefectLength(DeepScount_3, DefDistance)
                    If DeepLength = 0 Then
                        i = DeepScount_3
                        DeepScount_3 += 1
                        If DeepScount_3 >= TrackData.Length Then Exit For
                        DefDistance = TrackData(DeepScount_3)(0)
                        blankReadings += 1
                    Else
                        'Outer Defect Loop'

                        If DeepLength + DeepScount_3 < TrackData.Length Then

                            ' The block's row count plus its start gives the first row after the
                            ' block. That row is compared with the block's last row, moved back by
                            ' the number of rows skipped before the block. For example, with a
                            ' block at rows 20–24 and no skipped rows, row 24 at 300 and row 25 at
                            ' 330 gives 330 > 315, so a gap from 300 to 330 is added.
                            If CType(TrackData((DeepLength + DeepScount_3))(0), Double) > CType(TrackData(DeepLength + DeepScount_3 - blankReadings - 1)(0), Double) + 15 Then
                                'S3 will always be the first element

                                Try
                                    ' The Catch covers NotsArr being Nothing. The new gap goes to
                                    ' index NotNumber + 1 and takes that index as its ID, so the
                                    ' first added gap has ID 1.
                                    NotNumber = TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr.Length - 1

                                Catch
                                    ReDim TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(0)
                                    NotNumber = 0
                                    'Return length is null as not nots yet
                                End Try
                                ' Grows NotsArr by one entry, keeping the earlier gaps.
                                ReDim Preserve TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(NotNumber + 1)
                                TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(NotNumber + 1).Ends = Convert.ToInt32(GetTrackDataValue(DeepLength + DeepScount_3, 0))
                                TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(NotNumber + 1).Start = Convert.ToInt32(GetTrackDataValue(DeepLength + DeepScount_3 - 1, 0))
                                TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(NotNumber + 1).TrackNumber = (TrackNo + 1)
                                TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(NotNumber + 1).ID = NotNumber + 1
                            End If
                        End If

                        'Reset
                        blankReadings = 0
                        CurrentDefectArraypos = TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(0).Start - LastDist

                        ' Columns 3 to 18 are the 16 channels. The recorded Channel is i2 - 2,
                        ' which runs from 1 to 16.
                        For i2 = 3 To 18
                            MinLoss = 0
                            tempDepth = 0
                            i3 = 0
                            deepScount = 0
                            ' With the filter on, a channel's loss is the scaled average of the
                            ' readings that reach the threshold, and at least 4 of them are
                            ' needed. With it off, the loss is the single deepest reading.
                            If Common.CommonAtt.FilterOn Then
                                OriginalDefectLength = DeepLength
                                MinSum = 0
                                MinCount = 0
                                fifteen_mm_readings = 0
                                fifteen_mm_defects_removed = 0
                                For i3 = DeepScount_3 To DeepLength + DeepScount_3 - 1 'Deep count used for position in Trackarr, defectsize is we need to go forward 
                                    ' fifteen_mm_defects_removed is a local that only Single_defect_check can
                                    ' raise above zero. The counter passed in runs from 0 over the
                                    ' block's readings.
                                    tempDepth = Single_defect_check(OriginalDefectLength, fifteen_mm_readings, i3, i2, fifteen_mm_defects_removed)

                                    If tempDepth >= Common.CommonAtt.importThreshold Then
                                        MinSum = MinSum + tempDepth
                                        MinCount = MinCount + 1
                                    End If
                                    deepScount += 1
                                    tempDepth = 0
                                    fifteen_mm_readings += 1
                                Next
                                ' The global counter rises at most once per channel per block, and
                                ' only when Single_defect_check removed readings and the channel
                                ' still had some loss.
                                If fifteen_mm_defects_removed > 0 And MinSum > 0 Then
                                    Common.CommonAtt.fifteen_mm_of_defect_to_remove_count += 1
                                End If
                                fifteen_mm_defects_removed = 0
                                If MinCount > 0 Then
                                    ' Case 4 To 6 is tested first, so a count of 6 gets 1.2,
                                    ' counts of 7–8 get 1.15 and 9 or more get 1.1. For example,
                                    ' MinSum 100 over 5 readings gives 20 × 1.2 = 24. A count from
                                    ' 1 to 3 gives a loss of 0, so no defect is recorded.
                                    If MinCount >= 4 Then
                                        Dim x As Single = 0.0
                                        Select Case MinCount
                                            Case 4 To 6
                                                x = 1.2
                                            Case 6 To 8
                                                x = 1.15
                                            Case Is > 8
                                                x = 1.1
                                        End Select
                                        ' The Double result is rounded into an Integer. For
                                        ' example, 41 / 4 = 10.25, and 10.25 × 1.2 ≈ 12.3, which
                                        ' stores 12.
                                        MinLoss = MinSum / MinCount * x
                                    Else
                                        MinLoss = 0
                                    End If
                                End If
                                deepScount = 0
                                MinCount = 0
                            Else
                                fifteen_mm_readings = 0
                                fifteen_mm_defects_removed = 0
                                OriginalDefectLength = DeepLength
                                For i3 = DeepScount_3 To DeepLength + DeepScount_3 - 1 'Deep count used for position in Trackarr, defectsize is we need to go forward 
                                    Try
                                        tempDepth = TrackData(i3)(i2)
                                    Catch
                                        tempDepth = 0
                                    End Try
                                    deepScount += 1
                                    ' MinLoss ends as the largest Single_defect_check result over
                                    ' the block's rows for this channel.
                                    tempDepth = Single_defect_check(OriginalDefectLength, fifteen_mm_readings, i3, i2, fifteen_mm_defects_removed)
                                    If tempDepth > MinLoss Then
                                        'See if this defect is the deepest in the track
                                        MinLoss = tempDepth
                                    End If
                                    fifteen_mm_readings += 1
                                Next
                                If fifteen_mm_defects_removed > 0 And MinLoss > 0 Then
                                    Common.CommonAtt.fifteen_mm_of_defect_to_remove_count += 1
                                End If
                                fifteen_mm_defects_removed = 0
                            End If

                            ' Each channel that reaches the threshold adds its own entry, so one
                            ' block can add up to 16 entries, all at DefDistance. Stats also
                            ' receives every recorded loss.
                            If MinLoss >= Common.CommonAtt.importThreshold Then
                                'This can be called multiple times for same defect as different in different channels.
                                NO_of_defects += 1
                                'Get the next not number
                                Try
                                    NotNumber = TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr.Length - 1

                                Catch
                                    NotNumber = 0
                                End Try
                                deepScount = 0
                                TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).DefectArr(NO_of_defects - 1).Loss = MinLoss
                                TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).DefectArr(NO_of_defects - 1).Distance = DefDistance
                                TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).DefectArr(NO_of_defects - 1).Channel = i2 - 2
                                Stats(MinLoss, row, Plate, TrackNo, False)
                            End If
                        Next
                        ' Moves the cursor past the whole block. The next block starts at the
                        ' first row after it.
                        DeepScount_3 += DeepLength
                        If DeepScount_3 >= TrackData.Length Then
                            Exit For
                        Else
                            DefDistance = GetTrackDataValue(DeepScount_3, 0)
                            ' Setting i one below the cursor lets Next raise it to the cursor, so
                            ' the For bound check follows the real position. The loop also stops
                            ' once i passes ArrayLength.
                            i = DeepScount_3 - 1
                        End If
                    End If

                Next
                ' The track length is the distance of the last row read, rounded to a whole number.
                TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).Length = CType(TrackData(DeepScount_3 - 1)(0), Integer)

                TrackNo += 1

            Else

                ' In the non-datum branch the distances are expected to fall along the rows. The
                ' defects here also carry MachineName as their Type.
                Dim ArrayLength As Integer = TrackData.Length
                ' On this path, the length is the first reading row's distance, rounded to a whole number.
                TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).Length = CType(TrackData(16)(0), Integer)
                'Arrays

                ReDim TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).DefectArr(Common.CommonAtt.no_defects_in_plate_temp)
                Dim NO_of_defects As Integer
                'Array Loop
                For i = 16 To ArrayLength Step 1

                    DeepLength = GetDeepDefectLength(DeepScount_3, DefDistance)
                    ' A zero length is handled as in the datum branch, except that no bound check
                    ' comes before reading the next row. Reading past the last row throws into the
                    ' outer Catch, which ends the method.
                    If DeepLength = 0 Then
                        i = DeepScount_3
                        DeepScount_3 += 1
                        DefDistance = TrackData(DeepScount_3)(0)
                        blankReadings += 1
                    Else
                        'Outer Defect Loop'
                        If DeepLength + DeepScount_3 < TrackData.Length Then
                            ' NotsArr grows by one entry for every block that has a row after it,
                            ' whether or not a gap is found. Entries without a gap keep their
                            ' default values.
                            Try
                                NotNumber = TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr.Length - 1

                            Catch ex As Exception
                                ReDim TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(0)
                                NotNumber = 0 'hold the not count on that track coming from the track data structure
                                'Return length is null as not nots yet
                            End Try
                            ReDim Preserve TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(NotNumber + 1)
                            ' Here a gap is a fall of more than 15. For example, a block ending at
                            ' 500 followed by a row at 480 gives 500 > 495, so the gap runs from
                            ' 480 to 500, with Start as the lower distance.
                            If CType(TrackData(DeepLength + DeepScount_3 - 1)(0), Double) > CType(TrackData((DeepLength + DeepScount_3))(0), Double) + 15 Then
                                Try
                                    TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(NotNumber + 1).Start = CType(Convert.ToInt32(GetTrackDataValue(DeepLength + DeepScount_3, 0)) - LastDist, Integer)
                                    TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(NotNumber + 1).Ends = CType(Convert.ToInt32(GetTrackDataValue(DeepLength + DeepScount_3 - 1, 0)) - LastDist, Integer)
                                    TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(NotNumber + 1).TrackNumber = (TrackNo + 1)
                                    TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(NotNumber + 1).ID = NotNumber + 1
                                Catch ex As Exception

                                End Try
                            End If
                        End If

                        CurrentDefectArraypos = TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(0).Start

                        ' The per-channel reduction matches the datum branch: a filtered scaled
                        ' average or the deepest reading, with the same 4-reading minimum and
                        ' factors.
                        For i2 = 3 To 18
                            MinLoss = 0
                            tempDepth = 0
                            i3 = 0
                            deepScount = 0
                            If Common.CommonAtt.FilterOn Then
                                OriginalDefectLength = DeepLength
                                MinSum = 0
                                MinCount = 0
                                fifteen_mm_readings = 0
                                fifteen_mm_defects_removed = 0
                                For i3 = DeepScount_3 To DeepLength + DeepScount_3 - 1 'Deep count used for position in Trackarr, defectsize is we need to go forward 
                                    tempDepth = Single_defect_check(OriginalDefectLength, fifteen_mm_readings, i3, i2, fifteen_mm_defects_removed)
                                    If tempDepth >= Common.CommonAtt.importThreshold Then
                                        MinSum = MinSum + tempDepth
                                        MinCount = MinCount + 1
                                    End If
                                    deepScount += 1
                                    fifteen_mm_readings += 1
                                    tempDepth = 0
                                Next
                                If fifteen_mm_defects_removed > 0 And MinSum > 0 Then
                                    Common.CommonAtt.fifteen_mm_of_defect_to_remove_count += 1
                                End If
                                fifteen_mm_defects_removed = 0
                                If MinCount > 0 Then
                                    If MinCount >= 4 Then
                                        Dim x As Single = 0.0
                                        Select Case MinCount
                                            Case 4 To 6
                                                x = 1.2
                                            Case 6 To 8
                                                x = 1.15
                                            Case Is > 8
                                                x = 1.1
                                        End Select
                                        MinLoss = MinSum / MinCount * x
                                    Else
                                        MinLoss = 0
                                    End If
                                End If
                                deepScount = 0
                                MinCount = 0
                            Else
                                fifteen_mm_readings = 0
                                OriginalDefectLength = DeepLength
                                fifteen_mm_defects_removed = 0
                                For i3 = DeepScount_3 To DeepLength + DeepScount_3 - 1 'Deep count used for position in Trackarr, defectsize is we need to go forward 
                                    tempDepth = Single_defect_check(OriginalDefectLength, fifteen_mm_readings, i3, i2, fifteen_mm_defects_removed)
                                    deepScount += 1
                                    If tempDepth > MinLoss Then
                                        'See if this defect is the deepest in the track
                                        MinLoss = tempDepth
                                    End If
                                    fifteen_mm_readings += 1
                                Next
                                If fifteen_mm_defects_removed > 0 And MinLoss > 0 Then
                                    Common.CommonAtt.fifteen_mm_of_defect_to_remove_count += 1
                                End If
                                fifteen_mm_defects_removed = 0
                            End If
                            ' DefectArr entries fill from index 0 in block and channel order. As
                            ' in the datum branch, an entry past the array's size throws into the
                            ' outer Catch.
                            If MinLoss >= Common.CommonAtt.importThreshold Then
                                NO_of_defects += 1
                                Try
                                    NotNumber = TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr.Length - 1
                                Catch ex As Exception
                                    NotNumber = 0
                                End Try
                                deepScount = 0
                                OriginalDefectLength = DeepScount_3 - (DeepLength + DeepScount_3 - 1)
                                MinSum = 0
                                MinCount = 0

                                TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).DefectArr(NO_of_defects - 1).Loss = MinLoss
                                TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).DefectArr(NO_of_defects - 1).Distance = DefDistance
                                TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).DefectArr(NO_of_defects - 1).Channel = i2 - 2
                                TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).DefectArr(NO_of_defects - 1).Type = MachineName
                                Stats(MinLoss, row, Plate, TrackNo, False)
                            End If
                        Next
                        ' The cursor moves on by the block length. Because i is set one below the
                        ' new cursor, the next pass starts at that block.
                        DeepScount_3 += DeepLength
                        If DeepScount_3 >= TrackData.Length Then
                            Exit For
                        Else
                            DefDistance = TrackData(DeepScount_3)(0)
                            i = DeepScount_3 - 1
                        End If
                    End If

                Next


            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Fills transverse track TransNo from 3D data, with defects tagged Top or Bottom by surface.
    ''' When appendDefects_3D is True, existing gaps and defects are kept and new defects are added
    ''' after them. The outer Try with an empty Catch ends the method quietly on any error.
    ''' </summary>
    Private Sub FillTransverseTracks3D(row As Integer, Plate As Integer, TransNo As Integer, FromDatum As Boolean, TDcountReturn As Integer, surface As Common.SurfaceType, appendDefects_3D As Boolean)
        Dim NotNumber As Integer
        Try
            MachineName = "3D"
            Dim counter As Integer
            Dim LastDist As Single
            Dim MaxThickness As Integer
            Dim i As Integer
            Dim i2 As Integer
            Dim index As Integer
            Dim DefectLength As Integer
            Dim deepScount As Integer
            Dim DeepScount_3 As Integer
            Dim tempDepth As Integer
            Dim MinDepth As Integer
            Dim MinLoss As Integer
            Dim CurrentDefectArraypos As Integer
            Dim TransTopDistance As Integer
            Dim TransBotDistance As Integer
            Dim DefDistance As Integer
            Dim TransNotCount As Integer
            Dim LastOverlap As Integer
            ' When not appending, this clears the track's defects and gaps and also the plate-wide
            ' Vacuum and PatchPlate arrays, then writes a lead gap from 0 to 0 with ID 0.
            If Not appendDefects_3D Then ReDim Preserve TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).DefectArr(0)
            Dim TDcount As Integer = GetTrackDataValue(2, 2)
            ' The block cursor starts at the first reading row, and DefDistance at that row's
            ' distance.
            DeepScount_3 = 16
            DefDistance = GetTrackDataValue(16, 0)
            Dim ZeroCount As Integer = 0
            If Not appendDefects_3D Then
                ReDim TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).DefectArr(0)
                ReDim TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).NotsArr(0)
                ReDim TankData.Tank.Row(row).Plates(Plate).Vacuum(0)
                ReDim TankData.Tank.Row(row).Plates(Plate).PatchPlate(0)
                TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).NotsArr(0).Start = 0
                TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).NotsArr(0).Ends = 0
                TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).NotsArr(0).TrackNumber = (TransNo + 1)
                TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).NotsArr(0).ID = NotNumber
                TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).IsVirtual = False
                TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).DistanceX = CType(GetTrackDataValue(1, 2), Integer)
            End If

            ' These two checks run even when appending. The second one pulls DistanceX back when
            ' the track would pass the plate end. For example, with PlateLength 2000, a value of
            ' 1800 and a width offset of 0, 1800 + 250 >= 2000, so DistanceX becomes 1750 -
            ' SideOffset.
            If CType(TrackData(1)(2), Double) = 0 Then TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).DistanceX = CType(GetTrackDataValue(1, 2), Integer)
            If CType(TrackData(1)(2), Double) + 250 + TankData.Tank.Row(row).Plates(Plate).FloormapDataWidthOffset / 2 >= TankData.Tank.Row(row).Plates(Plate).PlateLength Then TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).DistanceX = TankData.Tank.Row(row).Plates(Plate).PlateLength - 250 - Common.CommonAtt.SideOffset
            Dim StartDistance As Integer = CType(GetTrackDataValue(16, 0), Integer)
            Dim EndDistance As Integer = CType(GetTrackDataValue(TrackData.Length - 1, 0), Integer)


            ' Overwrites TrackData(2)(2) with the smaller of the first and last reading distances.
            ' Everything below that reads (2)(2), and any later reader of TrackData, sees this
            ' value.
            If StartDistance <= EndDistance Then
                TrackData(2)(2) = GetTrackDataValue(16, 0)
            Else
                TrackData(2)(2) = GetTrackDataValue(TrackData.Length - 1, 0)
            End If

            Dim MainOverlap As Integer = 0
            ' The overlap comes from normal track 1 only when the plate has more than one normal
            ' track; otherwise it is 0. Track must already be allocated, or .Length throws into
            ' the outer Catch.
            If TankData.Tank.Row(row).Plates(Plate).Track.Length > 1 Then MainOverlap = TankData.Tank.Row(row).Plates(Plate).Track(0 + 1).Overlap

            ' The length is the larger of TrackData(4)(2) and the rewritten (2)(2), plus the
            ' overlap. For example, 900 and 30 with an overlap of 50 gives 950. In the opposite
            ' direction, equal values use the first reading's distance instead.
            If FromDatum = True Then
                TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).ScanDirection = "SAME" 'if from datum
                TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).DistanceY = CType(TrackData(2)(2), Integer)
                If Convert.ToInt32(TrackData(4)(2)) > Convert.ToInt32(TrackData(2)(2)) Then
                    TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).Length = TrackData(4)(2) + MainOverlap
                Else
                    TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).Length = TrackData(2)(2) + MainOverlap
                End If
            Else
                TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).ScanDirection = "OPPOSITE"
                TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).DistanceY = CType(TrackData(2)(2), Integer)
                If Convert.ToInt32(TrackData(4)(2)) = Convert.ToInt32(TrackData(2)(2)) Then
                    TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).Length = TrackData(16)(0) + MainOverlap
                Else
                    If Convert.ToInt32(TrackData(4)(2)) > Convert.ToInt32(TrackData(2)(2)) Then
                        TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).Length = TrackData(4)(2) + MainOverlap

                    Else
                        TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).Length = TrackData(2)(2) + MainOverlap
                    End If
                End If
            End If
            Dim TrackDataLen As Integer = TrackData.Length

            ' Defects are gathered only when no_defects_in_plate_temp is positive. The array is
            ' sized ahead here, and after the loop RemoveZeroDefectsInArray returns the array that
            ' replaces it.
            If Common.CommonAtt.no_defects_in_plate_temp > 0 Then

                Dim defect As Integer = 0
                ' When appending to a list with more than one entry, new defects start after the
                ' old ones. For example, 10 existing entries and a capacity of 20 give an upper
                ' bound of 30, and writing starts at index 10. A one-entry array counts as empty
                ' and is rebuilt.
                If Not appendDefects_3D Or TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).DefectArr.Length = 1 Then
                    ReDim TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).DefectArr(Common.CommonAtt.no_defects_in_plate_temp)
                Else
                    If appendDefects_3D Then defect = TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).DefectArr.Length
                    ReDim Preserve TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).DefectArr(Common.CommonAtt.no_defects_in_plate_temp + TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).DefectArr.Length)
                End If
                'Array Loop
                Dim DefectCount_5 As Integer = 0
                Dim ReadingCount_5 As Integer = 0
                Dim SensorsNumber As Integer = 0
                Dim StartIndex As Integer = 0
                Dim EndIndex As Integer = 0
                Dim ScanDistance As Integer = 0
                Dim PreviousScanDistance As Integer = 0
                Dim fifteen_mm_defects_removed As Integer = 0
                Dim UTRE As Integer = 0

                ' The Step only moves i. Blocks are advanced through DeepScount_3 by DefectLength,
                ' and a zero DefectLength (a row whose distance is not a whole number) by one row.
                For i = 16 To TrackDataLen Step Common.CommonAtt.NumberOfReadingsPerDefectBlock_3D
                    DefectLength = GetDeepDefectLength(DeepScount_3, DefDistance)
                    ' Only the bottom surface records gaps.
                    If surface = Common.SurfaceType.Bottom Then
                        If DefectLength + DeepScount_3 < TrackData.Length Then
                            Dim EndDistance3d As Integer
                            Dim StartDistance3d As Integer
                            ' The jump threshold is NotJumpTrigger_3D, and the comparison flips
                            ' with the scan direction. For example, from datum with a trigger of
                            ' 15, a block ending at 100 followed by 120 gives 115 < 120, which is
                            ' a gap.
                            If FromDatum Then
                                EndDistance3d = CType(TrackData(DefectLength + DeepScount_3 - 1)(0), Double) + Common.CommonAtt.NotJumpTrigger_3D
                                StartDistance3d = CType(TrackData(DefectLength + DeepScount_3)(0), Integer)
                            Else
                                StartDistance3d = CType(TrackData(DefectLength + DeepScount_3 - 1)(0), Integer)
                                EndDistance3d = CType(TrackData(DefectLength + DeepScount_3)(0), Double) + Common.CommonAtt.NotJumpTrigger_3D
                            End If
                            If EndDistance3d < StartDistance3d Then
                                Try
                                    ' Using Length as the index appends the new gap after the
                                    ' existing ones. Every gap added here gets ID 0, and its Start
                                    ' is always the lower of the two distances.
                                    NotNumber = TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).NotsArr.Length
                                Catch
                                    ReDim TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).NotsArr(0)
                                    NotNumber = 0
                                End Try
                                ReDim Preserve TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).NotsArr(NotNumber)
                                StartIndex = Convert.ToInt32(GetTrackDataValue(DefectLength + DeepScount_3, 0))
                                EndIndex = Convert.ToInt32(GetTrackDataValue(DefectLength + DeepScount_3 - 1, 0))

                                If StartIndex < EndIndex Then
                                    TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).NotsArr(NotNumber).Start = StartIndex
                                    TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).NotsArr(NotNumber).Ends = EndIndex
                                Else
                                    TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).NotsArr(NotNumber).Start = EndIndex
                                    TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).NotsArr(NotNumber).Ends = StartIndex
                                End If
                                TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).NotsArr(NotNumber).TrackNumber = (TransNo + 1)
                                TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).NotsArr(NotNumber).ID = 0
                            End If
                        End If
                    End If

                    counter = 0

                    ' Channels are taken in groups of NumberOfChannelsToConsume adjacent columns,
                    ' and each group yields at most one defect per block.
                    For i2 = Common.CommonAtt.ChannelStart_3D To Common.CommonAtt.ChannelEnd_3D Step Common.CommonAtt.NumberOfChannelsToConsume
                        ' This Try covers one group, so an error, including a write past the end
                        ' of DefectArr, skips only that group and the loop goes on.
                        Try
                            MinDepth = 0
                            tempDepth = 0
                            index = 0
                            ScanDistance = 0
                            DefectCount_5 = 0
                            fifteen_mm_defects_removed = 0
                            ' DefectCount_5 keeps counting across every channel in the group. For
                            ' example, a group of 2 over a block of 5 rows counts from 0 to 9
                            ' while ReadingCount_5 stays 5.
                            ReadingCount_5 = DefectLength
                            For ChannelLoopAcross = 0 To Common.CommonAtt.NumberOfChannelsToConsume - 1 Step 1
                                For index = DeepScount_3 To DefectLength + DeepScount_3 - 1 Step 1
                                    Try
                                        tempDepth = TrackData(index)(i2 + ChannelLoopAcross)
                                    Catch
                                        tempDepth = 0
                                    End Try
                                    ScanDistance += 1
                                    tempDepth = Single_defect_check(ReadingCount_5, DefectCount_5, index, i2, fifteen_mm_defects_removed)
                                    If tempDepth > MinDepth Then
                                        'See if this defect is the deepest in the track
                                        MinDepth = tempDepth
                                    End If
                                    DefectCount_5 += 1
                                Next
                            Next
                            If fifteen_mm_defects_removed > 0 And MinDepth > 0 Then
                                Common.CommonAtt.fifteen_mm_of_defect_to_remove_count += 1
                            End If
                            fifteen_mm_defects_removed = 0
                            ' MinDepth is the largest Single_defect_check result over the group's
                            ' rows, and only a value at or above the import threshold is stored.
                            If MinDepth >= Common.CommonAtt.importThreshold Then
                                defect += 1
                                'This can be called multiple times for same defect as different in different channels.
                                Try
                                    NotNumber = TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).NotsArr.Length
                                Catch ex As Exception
                                    NotNumber = 0
                                End Try
                                ScanDistance = 0
                                ' counter is 0 here, so Distance is the block's first-row
                                ' distance. Channel is the zero-based group index; for example, a
                                ' start of 3, groups of 2 and i2 = 7 give (7 - 3) / 2 = 2.
                                TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).DefectArr(defect - 1).Loss = MinDepth
                                'Column loss
                                TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).DefectArr(defect - 1).Distance = DefDistance + counter
                                'Dist
                                TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).DefectArr(defect - 1).Channel = CType((CType(i2, Double) - Common.CommonAtt.ChannelStart_3D) / Common.CommonAtt.NumberOfChannelsToConsume, Integer)
                                TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).DefectArr(defect - 1).Type = MachineName

                                ' 100 marks a top-surface defect and 0 marks a bottom one.
                                If surface = Common.SurfaceType.Top Then
                                    TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).DefectArr(defect - 1).TopOrBottom = 100   ' TOP
                                Else
                                    TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).DefectArr(defect - 1).TopOrBottom = 0  ' BOTTOM
                                End If

                            End If


                        Catch ex As Exception

                        End Try

                    Next
                    ' Math.Max makes a zero-length block still advance one row, so the scan cannot
                    ' stall on the same row.
                    DeepScount_3 += Math.Max(DefectLength, 1)
                    If DeepScount_3 >= TrackData.Length Then
                        Exit For
                    Else
                        DefDistance = TrackData(DeepScount_3)(0)
                        ' Keeps i one below the cursor so that Next brings it level with the
                        ' cursor.
                        i = DeepScount_3 - 1
                    End If
                Next

                'DATA MODIFICATION: returning value
                TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).DefectArr = RemoveZeroDefectsInArray(TankData.Tank.Row(row).Plates(Plate).Transverse(TransNo).DefectArr)
            End If
        Catch ex As Exception

        End Try
    End Sub


End Class
