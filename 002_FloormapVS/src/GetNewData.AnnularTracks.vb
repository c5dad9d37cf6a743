' Turns the rows of TrackData into defect and gap records for one track of an annular plate in
' TankData, from either a VS scan or a 3D scan. Each fill routine walks the rows from row 16
' onward and asks GetDeepDefectLength how many rows form the block that starts at the current row.
' It then reduces each channel's readings over that block to one loss value. Every reading first
' passes through Single_defect_check, which drops a reading whose neighbours within
' mm_of_defect_to_remove rows are zero and counts the drop. A loss that reaches importThreshold
' becomes a DefectArr entry, and a jump in distance after a block becomes a NotsArr entry. The
' routines share TrackData, TankData, MachineName, Maxtemp_forward, Maxtemp_behind and the
' counters in Common.CommonAtt, so TrackData must hold the track's rows before either fill runs.
Partial Public Class GetNewData

    ''' <summary>
    ''' Returns the reading at row ColumnLoop, channel ChannelLoop, or 0 when that reading is zero,
    ''' out of range or judged isolated. Here number_in_block is the block's row count and
    ''' current_id_in_block is the reading's position in the block, counted from 0; the fill
    ''' routines pass their block length and running Column_Readings.
    ''' </summary>
    Function Single_defect_check(ByVal number_in_block As Integer, ByVal current_id_in_block As Integer, ByVal ColumnLoop As Integer, ByVal ChannelLoop As Integer, ByRef fifteen_mm_defects_removed As Integer) As Integer

        ' Both neighbour fields are reset on every call, so after return they hold only the last
        ' neighbours this call read, or 0.
        Maxtemp_forward = 0
        Maxtemp_behind = 0
        Dim numerical_array_return As Integer

        ' A row or channel outside TrackData is caught here and treated as a zero reading.
        Try
            numerical_array_return = TrackData(ColumnLoop)(ChannelLoop)
        Catch ex As Exception
            numerical_array_return = 0
        End Try

        ' Zero readings skip the neighbour test and are returned as 0.
        If numerical_array_return = 0 Then
        Else

            ' With mm_of_defect_to_remove at 0 or below, every non-zero reading is returned
            ' unchanged.
            If Common.CommonAtt.mm_of_defect_to_remove > 0 Then

                ' i widens the window by one row per pass, and the branch is chosen again on each
                ' pass because the end-of-block test depends on i. Example: in a block of 5 rows
                ' with a window of 2, the reading at position 3 has both neighbours tested at i =
                ' 1 (3 < 5 - 1), but only the row behind tested at i = 2 (3 >= 5 - 2). The first
                ' pass whose tested neighbours are zero returns 0 and counts one drop.
                For i = 1 To Common.CommonAtt.mm_of_defect_to_remove
                    ' The first reading of a block has no row behind it inside the block, so only
                    ' the rows ahead are tested. These neighbour reads sit outside the Try, so an
                    ' index past TrackData's end leaves this function as an exception.
                    If current_id_in_block = 0 Then
                        'check ahead
                        Maxtemp_forward = CInt(TrackData(ColumnLoop + i)(ChannelLoop))
                        If Maxtemp_forward = 0 Then
                            numerical_array_return = 0
                            Common.CommonAtt.mm_of_defect_to_remove_count += 1
                            fifteen_mm_defects_removed += 1
                            Exit For
                        End If
                    ElseIf current_id_in_block >= number_in_block - i Then
                        'check behind
                        Maxtemp_behind = CInt(TrackData(ColumnLoop - i)(ChannelLoop))
                        If Maxtemp_behind = 0 Then
                            numerical_array_return = 0
                            Common.CommonAtt.mm_of_defect_to_remove_count += 1
                            fifteen_mm_defects_removed += 1
                            Exit For
                        End If
                    Else
                        Maxtemp_behind = CInt(TrackData(ColumnLoop - i)(ChannelLoop))
                        Maxtemp_forward = CInt(TrackData(ColumnLoop + i)(ChannelLoop))

                        ' Rows i before and i after must both be zero, and runs between them are
                        ' not checked. Example: with a window of 2, a reading of 7 in the row
                        ' sequence 0, 0, 7, 9, 0 survives i = 1 (forward is 9) but is dropped at i
                        ' = 2, because the rows two before and two after are both 0.
                        If Maxtemp_forward = 0 AndAlso Maxtemp_behind = 0 Then
                            numerical_array_return = 0
                            ' mm_of_defect_to_remove_count is plate-wide and counts every dropped
                            ' reading; fifteen_mm_defects_removed is the caller's tally for the
                            ' current channel.
                            Common.CommonAtt.mm_of_defect_to_remove_count += 1
                            fifteen_mm_defects_removed += 1
                            Exit For
                        End If

                    End If
                Next
            End If
        End If

        Return numerical_array_return

    End Function

    ''' <summary>
    ''' Fills one VS track from TrackData. NotsArr(0) spans from 0 to the first reading's distance,
    ''' then each block may add one NotsArr gap entry and up to 16 DefectArr entries, one per
    ''' channel 3 to 18. FromDatum chooses whether distances are taken to rise along the rows or to
    ''' fall, which changes the gap test, how Start and Ends are taken and how Length is set. Any
    ''' exception ends the fill silently and leaves the track as far as it got.
    ''' </summary>
    Private Sub FillAnnularTracks(ByVal Plate As Integer, ByVal TrackNo As Integer, ByVal FromDatum As Boolean, ByVal TDcountReturn As Integer)

        Try
            MachineName = "VS"

            Dim DefectReadingNo As Integer
            Dim LastYear, DefectTrack As Integer
            ReDim TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).DefectArr(0)

            Dim scalefactorWidth As Single = 0
            Dim ChannelsStart As Integer = CInt(TrackData(3)(2))
            Dim Defect_Ch10 As Integer
            Dim Column As Integer
            ' Rows before 16 are not scanned as readings. From row 16 on, column 0 of each row is
            ' its distance and columns 3 to 18 are its channels.
            Defect_Ch10 = 16
            DefectTrack = CInt(TrackData(16)(0))

            ReDim TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).DefectArr(0)
            ReDim TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(0)

            Dim Loop_x As Integer = CInt(TrackData(1)(2))
            Dim Selection As Integer = CInt(TrackData(3)(2))

            LastYear = 0
            TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(0).Ends = CInt(DefectTrack - scalefactorWidth)
            TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(0).Start = 0
            TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(0).TrackNumber = TrackNo + 1
            ' DefectReadingNo is still 0 here, so the first note always has ID 0.
            TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(0).ID = DefectReadingNo

            ' NoOfReadings is stored as the caller's count, not counted from TrackData.
            TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NoOfReadings = TDcountReturn
            TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).IsVirtual = False


            TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).Overlap = 0


            Dim MaxTemp As Integer = 0
            Dim Loop_y As Integer = 0
            Dim TDcount As Integer = 0
            Dim ThreeSixtyData As Integer = 0
            Dim Temp As Integer = 0
            Dim Column_Readings As Integer = 0
            Dim TempNo As Single
            Dim NoOfChannels As Integer = 0
            Dim ChannelLoop As Integer
            Dim PreviousNots_external As Integer = 0
            Dim Bleedoff As Integer
            Dim ColumnLoop As Integer
            Dim GoBackNumber As Integer
            Dim TemporaryTDcount As Integer
            Dim fifteen_mm_defects_removed As Integer


            Dim No_defects_in_track As Integer = 0


            If FromDatum = True Then

                Dim maxtrack As Integer = TrackData.Length
                ' DefectArr is sized once per track with upper bound no_defects_in_plate_temp, so
                ' the track's defects must fit in that many slots plus one; unused trailing slots
                ' keep default values.
                ReDim TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).DefectArr(Common.CommonAtt.no_defects_in_plate_temp)

                No_defects_in_track = 0

                ' Column only drives the loop. The real cursor is Defect_Ch10, the first row of
                ' the current block, and DefectTrack holds that row's distance.
                For Column = Defect_Ch10 To maxtrack
                    ' A return of 0 means no block starts at this row (its distance is not a whole
                    ' number). The start moves one row on, DefectTrack is read from the new start,
                    ' and PreviousNots_external counts the rows passed this way. Past the last row
                    ' the scan ends.
                    ColumnLoop = GetDeepDefectLength(Defect_Ch10, DefectTrack)
                    If ColumnLoop = 0 Then
                        ' Column is put in step with Defect_Ch10; Next moves it one row on with it.
                        Column = Defect_Ch10
                        Defect_Ch10 += 1
                        If Defect_Ch10 >= TrackData.Length Then Exit For
                        DefectTrack = CInt(TrackData(Defect_Ch10)(0))
                        PreviousNots_external += 1
                    Else

                        ' The gap test needs the row just after the block, so a block that runs to
                        ' the last row adds no note.
                        If ColumnLoop + Defect_Ch10 < TrackData.Length Then
                            ' PreviousNots_external reaches back past the rows skipped before this
                            ' block. Example with the gap of 15: a 4-row block starting at row 20
                            ' after 2 skipped rows compares row 24 with row 21. If row 21 is at
                            ' 100 and row 24 at 120, then 120 > 115, so a note is added from row
                            ' 23's distance to row 24's.
                            If CDbl(TrackData(ColumnLoop + Defect_Ch10)(0)) > CDbl(TrackData(ColumnLoop + Defect_Ch10 - PreviousNots_external - 1)(0)) + 15 Then
                                Try
                                    ' NotsArr already has at least one element here, so the new
                                    ' entry is appended at index Length and takes that index as
                                    ' its ID.
                                    DefectReadingNo = TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr.Length - 1
                                Catch ex As Exception
                                    ReDim TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(0)
                                    DefectReadingNo = 0
                                End Try

                                ReDim Preserve TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(DefectReadingNo + 1)
                                TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(DefectReadingNo + 1).Ends = Convert.ToInt32(TrackData(ColumnLoop + Defect_Ch10)(0))
                                TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(DefectReadingNo + 1).Start = Convert.ToInt32(TrackData(ColumnLoop + Defect_Ch10 - 1)(0))
                                TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(DefectReadingNo + 1).TrackNumber = TrackNo + 1
                                TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(DefectReadingNo + 1).ID = DefectReadingNo + 1
                            End If
                        End If

                        ' The skip count applies only to the first block after a run of skipped
                        ' rows.
                        PreviousNots_external = 0

                        Bleedoff = CInt(TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(0).Start - scalefactorWidth)

                        ' Each channel is reduced on its own. The stored Channel is ChannelLoop -
                        ' 2, so channels 3 to 18 are saved as 1 to 16.
                        For ChannelLoop = 3 To 18

                            MaxTemp = 0
                            Loop_y = 0
                            NoOfChannels = 0
                            GoBackNumber = 0
                            Column_Readings = 0

                            ' With FilterOn, the loss is a weighted mean of the block's readings
                            ' that reach importThreshold; without it, the loss is the block's
                            ' largest reading.
                            If Common.CommonAtt.FilterOn = True Then
                                TemporaryTDcount = ColumnLoop
                                TDcount = 0
                                Temp = 0
                                ThreeSixtyData = 0
                                TempNo = 0

                                ' The block length and each reading's position in it are passed so
                                ' that Single_defect_check knows which neighbours to test.
                                For InnerColumn As Integer = Defect_Ch10 To ColumnLoop + Defect_Ch10 - 1
                                    Loop_y = InnerColumn
                                    Temp = Single_defect_check(TemporaryTDcount, Column_Readings, InnerColumn, ChannelLoop, fifteen_mm_defects_removed)

                                    If Temp >= Common.CommonAtt.importThreshold Then
                                        TDcount = TDcount + Temp
                                        ThreeSixtyData = ThreeSixtyData + 1
                                    End If
                                    TempNo = TempNo + 1
                                    Temp = 0
                                    Column_Readings += 1
                                Next

                                ' The plate-wide fifteen_mm_of_defect_to_remove_count rises once
                                ' per block and channel when at least one reading was dropped and
                                ' a positive total still remained.
                                If fifteen_mm_defects_removed > 0 And TDcount > 0 Then
                                    Common.CommonAtt.fifteen_mm_of_defect_to_remove_count += 1
                                End If
                                fifteen_mm_defects_removed = 0

                                ' If no reading reaches the threshold, MaxTemp stays 0 and no
                                ' defect is recorded for this channel.
                                If ThreeSixtyData > 0 Then
                                    If ThreeSixtyData >= 4 Then
                                        'find multiplication factor for small defect
                                        TempNo = 0
                                        ' Case 4 To 6 catches 6 first, so 1.2 applies to 4 to 6
                                        ' readings, 1.15 to 7 and 8, and 1.1 above 8. Example: 5
                                        ' qualifying readings summing 200 give 200 / 5 * 1.2 = 48;
                                        ' 10 summing 300 give 30 * 1.1 = 33.
                                        Select Case ThreeSixtyData
                                            Case 4 To 6
                                                TempNo = 1.2
                                            Case 6 To 8
                                                TempNo = 1.15
                                            Case Is > 8
                                                TempNo = 1.1
                                        End Select
                                        ' CInt rounds to the nearest whole number, with halves
                                        ' going to the even neighbour.
                                        MaxTemp = CInt(((TDcount / ThreeSixtyData) * TempNo))
                                    Else
                                        'need to set to zero here as defect is too small to consider
                                        MaxTemp = 0
                                    End If
                                End If

                                TempNo = 0
                                ThreeSixtyData = 0

                            Else
                                Column_Readings = 0
                                fifteen_mm_defects_removed = 0
                                TemporaryTDcount = ColumnLoop

                                For InnerColumn As Integer = Defect_Ch10 To ColumnLoop + Defect_Ch10 - 1
                                    Loop_y = InnerColumn
                                    Temp = CInt(TrackData(InnerColumn)(ChannelLoop))

                                    TempNo = TempNo + 1
                                    Temp = Single_defect_check(TemporaryTDcount, Column_Readings, InnerColumn, ChannelLoop, fifteen_mm_defects_removed)
                                    ' MaxTemp was reset to 0 for this channel, so it ends as the
                                    ' largest reading that Single_defect_check kept, or 0.
                                    If Temp > MaxTemp Then
                                        MaxTemp = Temp
                                    End If
                                    Column_Readings += 1
                                Next

                                If fifteen_mm_defects_removed > 0 And MaxTemp > 0 Then
                                    Common.CommonAtt.fifteen_mm_of_defect_to_remove_count += 1
                                End If
                                fifteen_mm_defects_removed = 0
                            End If


                            ' A filtered mean below importThreshold, or fewer than 4 qualifying
                            ' readings, adds nothing.
                            If MaxTemp >= Common.CommonAtt.importThreshold Then

                                ' No_defects_in_track is a running count, so each defect goes to
                                ' index count - 1 and the entries stay in scan order.
                                No_defects_in_track += 1

                                Try
                                    DefectReadingNo = TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr.Length - 1
                                Catch ex As Exception
                                    DefectReadingNo = 0
                                End Try

                                TempNo = 0

                                TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).DefectArr(No_defects_in_track - 1).Loss = MaxTemp
                                ' Distance is the distance of the block's first row, not of the
                                ' reading that gave the loss.
                                TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).DefectArr(No_defects_in_track - 1).Distance = DefectTrack
                                TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).DefectArr(No_defects_in_track - 1).Channel = ChannelLoop - 2

                                ' Stats receives every recorded loss, with LastYear still 0.
                                Stats(MaxTemp, LastYear, Plate, TrackNo, False)

                            End If
                        Next
                        ' Skipping the whole block stops its rows from starting another block;
                        ' reaching or passing the last row ends the scan.
                        Defect_Ch10 += ColumnLoop
                        If Defect_Ch10 >= TrackData.Length Then Exit For
                        DefectTrack = CInt(TrackData(Defect_Ch10)(0))
                        ' Column is set one below Defect_Ch10 because Next adds one.
                        Column = Defect_Ch10 - 1
                    End If
                Next
                ' Track length is the distance of the last row reached, rounded to a whole number.
                TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).Length = CInt(TrackData(Defect_Ch10 - 1)(0))
                TrackNo += 1
            Else
                Dim maxtrack As Integer = TrackData.Length

                ' This branch takes the first reading's distance, rounded, as the length. Its gap test
                ' expects distances to fall, so the first row is the far end.
                TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).Length = CInt(TrackData(16)(0))

                ReDim TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).DefectArr(Common.CommonAtt.no_defects_in_plate_temp)

                For Column = Defect_Ch10 To maxtrack
                    ' This is the same block walk as the datum branch, but the skipped-row path
                    ' reads the next distance without an end check, so stepping past the last row
                    ' raises an exception that the outer Catch takes, ending the fill.
                    ColumnLoop = GetDeepDefectLength(Defect_Ch10, DefectTrack)
                    If ColumnLoop = 0 Then
                        Column = Defect_Ch10
                        Defect_Ch10 += 1
                        DefectTrack = CInt(TrackData(Defect_Ch10)(0))
                        PreviousNots_external += 1
                    Else
                        ' In this branch NotsArr grows by one for every block that has a following
                        ' row, whether or not the gap test passes. An entry added without a gap
                        ' keeps default fields.
                        If ColumnLoop + Defect_Ch10 < TrackData.Length Then
                            Try
                                DefectReadingNo = TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr.Length - 1
                            Catch ex As Exception
                                ReDim TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(0)
                                DefectReadingNo = 0
                            End Try
                            ReDim Preserve TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(DefectReadingNo + 1)

                            ' With falling distances, the gap is the block's last row minus the
                            ' next row. Example: last row at 300 and next at 280 gives 300 > 295,
                            ' so the note runs from 280 (Start) to 300 (Ends), with the smaller
                            ' distance first.
                            If CDbl(TrackData(ColumnLoop + Defect_Ch10 - 1)(0)) > CDbl(TrackData(ColumnLoop + Defect_Ch10)(0)) + 15 Then
                                Try
                                    ' A failure while filling the note is ignored, and the entry
                                    ' stays partly filled.
                                    TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(DefectReadingNo + 1).Start = CInt(Convert.ToInt32(TrackData(ColumnLoop + Defect_Ch10)(0)) - scalefactorWidth)
                                    TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(DefectReadingNo + 1).Ends = CInt(Convert.ToInt32(TrackData(ColumnLoop + Defect_Ch10 - 1)(0)) - scalefactorWidth)
                                    TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(DefectReadingNo + 1).TrackNumber = TrackNo + 1
                                    TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(DefectReadingNo + 1).ID = DefectReadingNo + 1
                                Catch ex As Exception
                                End Try

                            End If
                        End If
                        Bleedoff = TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(0).Start
                        For ChannelLoop = 3 To 18
                            MaxTemp = 0
                            Loop_y = 0
                            NoOfChannels = 0
                            GoBackNumber = 0
                            Column_Readings = 0
                            ' This is the same per-channel reduction as the datum branch: a
                            ' filtered weighted mean, or the block maximum.
                            If Common.CommonAtt.FilterOn = True Then
                                TemporaryTDcount = ColumnLoop
                                TDcount = 0
                                Temp = 0
                                ThreeSixtyData = 0
                                TempNo = 0
                                For InnerColumn As Integer = Defect_Ch10 To ColumnLoop + Defect_Ch10 - 1
                                    Loop_y = InnerColumn
                                    Temp = Single_defect_check(TemporaryTDcount, Column_Readings, InnerColumn, ChannelLoop, fifteen_mm_defects_removed)
                                    If Temp >= Common.CommonAtt.importThreshold Then
                                        TDcount = TDcount + Temp
                                        ThreeSixtyData = ThreeSixtyData + 1
                                    End If
                                    TempNo = TempNo + 1
                                    Column_Readings += 1
                                    Temp = 0
                                Next
                                If fifteen_mm_defects_removed > 0 And TDcount > 0 Then
                                    Common.CommonAtt.fifteen_mm_of_defect_to_remove_count += 1
                                End If
                                fifteen_mm_defects_removed = 0
                                If ThreeSixtyData > 0 Then
                                    If ThreeSixtyData >= 4 Then
                                        'find multiplication factor for small defect
                                        TempNo = 0
                                        ' The factors are as in the datum branch: 1.2 for 4 to 6
                                        ' readings, 1.15 for 7 and 8, and 1.1 above 8.
                                        Select Case ThreeSixtyData
                                            Case 4 To 6
                                                TempNo = 1.2
                                            Case 6 To 8
                                                TempNo = 1.15
                                            Case Is > 8
                                                TempNo = 1.1
                                        End Select
                                        MaxTemp = CInt(((TDcount / ThreeSixtyData) * TempNo))
                                    Else
                                        'need to set to zero here as defect is too small to consider
                                        MaxTemp = 0
                                    End If
                                End If
                                TempNo = 0
                                ThreeSixtyData = 0
                            Else
                                Column_Readings = 0
                                TemporaryTDcount = ColumnLoop
                                TempNo = 0
                                fifteen_mm_defects_removed = 0
                                For InnerColumn As Integer = Defect_Ch10 To ColumnLoop + Defect_Ch10 - 1
                                    Loop_y = InnerColumn
                                    Temp = Single_defect_check(TemporaryTDcount, Column_Readings, InnerColumn, ChannelLoop, fifteen_mm_defects_removed)

                                    TempNo = TempNo + 1
                                    If Temp > MaxTemp Then
                                        MaxTemp = Temp
                                    End If
                                    Column_Readings += 1
                                Next
                                If fifteen_mm_defects_removed > 0 And MaxTemp > 0 Then
                                    Common.CommonAtt.fifteen_mm_of_defect_to_remove_count += 1
                                End If
                                fifteen_mm_defects_removed = 0
                            End If

                            ' Here each defect also records Type as MachineName, which was set to
                            ' "VS" at the top.
                            If MaxTemp >= Common.CommonAtt.importThreshold Then
                                No_defects_in_track += 1
                                Try
                                    DefectReadingNo = TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr.Length - 1
                                Catch ex As Exception
                                    DefectReadingNo = 0
                                End Try
                                TempNo = 0
                                GoBackNumber = Defect_Ch10 - (ColumnLoop + Defect_Ch10 - 1)
                                NoOfChannels = 0
                                TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).DefectArr(No_defects_in_track - 1).Loss = MaxTemp
                                TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).DefectArr(No_defects_in_track - 1).Distance = DefectTrack
                                TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).DefectArr(No_defects_in_track - 1).Channel = ChannelLoop - 2
                                TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).DefectArr(No_defects_in_track - 1).Type = MachineName

                                Stats(MaxTemp, LastYear, Plate, TrackNo, False)

                            End If
                        Next
                        ' Advance past the block exactly as in the datum branch.
                        Defect_Ch10 += ColumnLoop
                        If Defect_Ch10 >= TrackData.Length Then Exit For
                        DefectTrack = CInt(TrackData(Defect_Ch10)(0))
                        Column = Defect_Ch10 - 1
                    End If
                Next

            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Fills one track of a 3D scan for the given surface. Unlike the VS fill, it keeps the
    ''' DefectArr and NotsArr entries the track already has and appends to them. It reads channels
    ''' in steps set in CommonAtt, always takes the block maximum, and sets the track's end points
    ''' and its overlap with the previous track. Any exception ends the fill silently.
    ''' </summary>
    Private Sub FillAnnularTracks3D(ByVal Plate As Integer, ByVal TrackNo As Integer, ByVal FromDatum As Boolean, ByVal TDcountReturn As Integer, ByVal surface As Common.SurfaceType)
        Try
            MachineName = "3D"
            Dim DefectReadingNo As Integer

            Dim LastYear, DefectTrack As Integer


            Dim scalefactorWidth As Single = 0
            Dim ChannelsStart As Integer = CInt(GetTrackDataValue(3, 2))

            Dim Loop_x As Integer
            Dim Selection As Integer
            Dim Column As Integer
            Dim Defect_Ch10 As Integer

            Defect_Ch10 = 16
            DefectTrack = CInt(GetTrackDataValue(16, 0))

            Try
                ' Count on a Nothing array throws, so the Catch creates a one-slot array; an
                ' existing non-empty array is kept as it is.
                If TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).DefectArr.Count < 1 Then
                    ReDim TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).DefectArr(0)
                End If
            Catch ex As Exception
                ReDim TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).DefectArr(0)
            End Try

            Try
                If TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr.Count < 1 Then
                    ReDim TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(0)
                End If
            Catch ex As Exception
                ReDim TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(0)
            End Try

            Loop_x = CInt(GetTrackDataValue(1, 2))
            Selection = CInt(GetTrackDataValue(3, 2))

            ' NotsArr(0) is overwritten on each call, even when later entries from an earlier call
            ' are kept.
            TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(0).Ends = CInt(DefectTrack - scalefactorWidth)
            TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(0).Start = 0
            TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(0).TrackNumber = TrackNo + 1
            TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(0).ID = DefectReadingNo

            TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NoOfReadings = TDcountReturn
            TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).IsVirtual = False

            ' End points come from GetX1, GetY1, GetX2 and GetY2; the Y values feed the overlap
            ' below.
            TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).X1 = GetX1()
            TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).Y1 = GetY1()
            TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).X2 = GetX2()
            TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).Y2 = GetY2()

            Dim openingTrack As Integer
            ' openingTrack is the track width used for overlap. It is 250 for VS2 and any other
            ' machine. For FM3D it is TrackWidth3D, unless the plate's FloormapDataWidth differs
            ' from 300, in which case that width is used.
            Select Case Common.CommonAtt.MachineUsed
                Case Common.MachineType.VS2
                    openingTrack = 250
                Case Common.MachineType.FM3D
                    openingTrack = Common.CommonAtt.TrackWidth3D
                    If TankData.Annular_tracks.Annular(Plate).FloormapDataWidth <> 300 Then
                        openingTrack = TankData.Annular_tracks.Annular(Plate).FloormapDataWidth
                    End If
                Case Else
                    openingTrack = 250

            End Select

            ' The first track has no neighbour, so its overlap is 0, as it is whenever MachineUsed
            ' is 0.
            If TrackNo >= 1 Then

                If Common.CommonAtt.MachineUsed = 0 Then
                    TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).Overlap = 0
                Else
                    ' A track whose lower Y is at or beyond plateWidth - SideOffset gets no
                    ' overlap.
                    If Math.Min(TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).Y1, TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).Y2) >= TankData.Annular_tracks.Annular(Plate).plateWidth - TankData.Annular_tracks.Annular(Plate).SideOffset Then
                        TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).Overlap = 0
                    Else
                        ' Overlap is the width minus the distance between this track's lower Y and
                        ' the previous track's lower Y, so the previous track's Y values must
                        ' already be set. Example: width 250, this track at 400 and the previous
                        ' one at 200 give 250 - 200 = 50. Tracks further apart than the width give
                        ' a negative overlap.
                        Dim first As Double = TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).Y1
                        Dim second As Double = TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).Y2
                        Dim third As Double = TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo - 1).Y1
                        Dim fourth As Double = TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo - 1).Y2
                        TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).Overlap = CInt((openingTrack - (Math.Abs(Math.Min(first, second) - Math.Min(third, fourth)))))
                    End If
                End If

            Else
                TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).Overlap = 0
            End If

            Dim MaxTemp As Integer = 0
            Dim Loop_y As Integer = 0
            Dim TDcount As Integer = 0
            Dim ThreeSixtyData As Integer = 0
            Dim Temp As Integer = 0
            Dim Column_Readings As Integer = 0
            Dim TempNo As Single
            Dim NoOfChannels As Integer = 0
            Dim ChannelLoop As Integer
            Dim PreviousNots_external As Integer = 0
            Dim Bleedoff As Integer
            Dim ColumnLoop As Integer
            Dim GoBackNumber As Integer
            Dim TemporaryMaxTemp As Integer
            Dim temptrack As Integer
            Dim TemporaryTDcount As Integer
            Dim fifteen_mm_defects_removed As Integer

            Dim No_defects_in_track As Integer = 0

            Dim maxtrack As Integer = TrackData.Length
            ' maxdefectarray is the old upper bound, taken before the resize below.
            Dim maxdefectarray As Integer = TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).DefectArr.Length - 1

            ' An array with more than one slot grows by no_defects_in_plate_temp + 1 slots and
            ' keeps its contents; a single-slot array is replaced.
            If TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).DefectArr.Length > 1 Then
                ReDim Preserve TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).DefectArr(TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).DefectArr.Length + Common.CommonAtt.no_defects_in_plate_temp)
            Else
                ReDim TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).DefectArr(Common.CommonAtt.no_defects_in_plate_temp)
            End If
            ' New defects start at index maxdefectarray, the old top slot. Example: an array with
            ' upper bound 50 from an earlier call gets its first new defect at index 50, with room
            ' up to index 51 + no_defects_in_plate_temp. A single-slot array starts at index 0.
            No_defects_in_track = maxdefectarray

            For Column = Defect_Ch10 To maxtrack
                ' This is the same block walk as the VS fill; the skipped-row path reads the next
                ' distance through GetTrackDataValue.
                ColumnLoop = GetDeepDefectLength(Defect_Ch10, DefectTrack)
                If ColumnLoop = 0 Then
                    Column = Defect_Ch10
                    Defect_Ch10 += 1
                    DefectTrack = CInt(GetTrackDataValue(Defect_Ch10, 0))
                    PreviousNots_external += 1
                Else
                    If ColumnLoop + Defect_Ch10 < TrackData.Length Then

                        ' The gap threshold here is NotJumpTrigger_3D. The test expects rising
                        ' distances for both FromDatum values; FromDatum only decides which of the
                        ' two rows becomes Start and which becomes Ends.
                        If CDbl(TrackData(ColumnLoop + Defect_Ch10)(0)) > CDbl(TrackData(ColumnLoop + Defect_Ch10 - PreviousNots_external - 1)(0)) + Common.CommonAtt.NotJumpTrigger_3D Then
                            Try
                                DefectReadingNo = TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr.Length - 1
                            Catch ex As Exception
                                ReDim TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(0)
                                DefectReadingNo = 0
                            End Try
                            ReDim Preserve TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(DefectReadingNo + 1)
                            ' From datum, Start is the block's last row and Ends is the next row;
                            ' otherwise the two are swapped.
                            If FromDatum = True Then
                                TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(DefectReadingNo + 1).Ends = Convert.ToInt32(GetTrackDataValue(ColumnLoop + Defect_Ch10, 0))
                                TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(DefectReadingNo + 1).Start = Convert.ToInt32(GetTrackDataValue(ColumnLoop + Defect_Ch10 - 1, 0))
                            Else
                                TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(DefectReadingNo + 1).Start = CInt(Convert.ToInt32(GetTrackDataValue(ColumnLoop + Defect_Ch10, 0)) - scalefactorWidth)
                                TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(DefectReadingNo + 1).Ends = CInt(Convert.ToInt32(GetTrackDataValue(ColumnLoop + Defect_Ch10 - 1, 0)) - scalefactorWidth)
                            End If
                            TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(DefectReadingNo + 1).TrackNumber = TrackNo + 1
                            TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(DefectReadingNo + 1).ID = DefectReadingNo + 1
                        End If

                    End If
                    PreviousNots_external = 0

                    Bleedoff = CInt(TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr(0).Start - scalefactorWidth)

                    ' Only the channel at each step is read, so with a step above 1 the channels
                    ' in between are not examined.
                    For ChannelLoop = Common.CommonAtt.ChannelStart_3D To Common.CommonAtt.ChannelEnd_3D Step Common.CommonAtt.NumberOfChannelsToConsume
                        TemporaryMaxTemp = 0
                        temptrack = 0
                        MaxTemp = 0
                        Loop_y = 0
                        NoOfChannels = 0
                        GoBackNumber = 0
                        Column_Readings = 0
                        TemporaryTDcount = ColumnLoop

                        ' There is no FilterOn path here: the loss is always the largest reading
                        ' Single_defect_check keeps in the block.
                        For InnerColumn As Integer = Defect_Ch10 To ColumnLoop + Defect_Ch10 - 1
                            Loop_y += 1
                            MaxTemp = Single_defect_check(TemporaryTDcount, Column_Readings, InnerColumn, ChannelLoop, fifteen_mm_defects_removed)
                            If MaxTemp > TemporaryMaxTemp Then
                                TemporaryMaxTemp = MaxTemp
                            End If
                            Column_Readings += 1
                        Next
                        ' The plate-wide counter rises once per block and channel step when a
                        ' reading was dropped and a positive maximum remained.
                        If fifteen_mm_defects_removed > 0 And TemporaryMaxTemp > 0 Then
                            Common.CommonAtt.fifteen_mm_of_defect_to_remove_count += 1
                        End If
                        fifteen_mm_defects_removed = 0

                        If TemporaryMaxTemp >= Common.CommonAtt.importThreshold Then
                            No_defects_in_track += 1
                            Try
                                DefectReadingNo = TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).NotsArr.Length - 1
                            Catch ex As Exception
                                DefectReadingNo = 0
                            End Try
                            TempNo = 0
                            Loop_y = 0
                            NoOfChannels = 0
                            GoBackNumber = 0
                            TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).DefectArr(No_defects_in_track - 1).Loss = TemporaryMaxTemp
                            TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).DefectArr(No_defects_in_track - 1).Distance = DefectTrack
                            ' Channel is the step number. With ChannelStart_3D at 3 and a step of
                            ' 4, channel 11 is stored as (11 - 3) / 4 = 2; CInt rounds any
                            ' fraction half to even.
                            TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).DefectArr(No_defects_in_track - 1).Channel = CInt((ChannelLoop - Common.CommonAtt.ChannelStart_3D) / Common.CommonAtt.NumberOfChannelsToConsume)
                            TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).DefectArr(No_defects_in_track - 1).Type = MachineName
                            ' TopOrBottom is 100 for the top surface and 0 for any other surface.
                            If surface = Common.SurfaceType.Top Then
                                TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).DefectArr(No_defects_in_track - 1).TopOrBottom = 100
                            Else
                                TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).DefectArr(No_defects_in_track - 1).TopOrBottom = 0
                            End If

                        End If
                    Next
                    ' Skip the whole block; reaching or passing the last row ends the scan.
                    Defect_Ch10 += ColumnLoop
                    If Defect_Ch10 >= TrackData.Length Then Exit For
                    DefectTrack = CInt(TrackData(Defect_Ch10)(0))
                    Column = Defect_Ch10 - 1
                End If
            Next

            ' From datum, Length is the distance of the last row reached; otherwise it is row 16's
            ' distance, the first reading.
            If FromDatum = True Then
                TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).Length = Convert.ToInt32(TrackData(Defect_Ch10 - 1)(0))
            Else
                TankData.Annular_tracks.Annular(Plate).Annular_track(TrackNo).Length = Convert.ToInt32(TrackData(16)(0))
            End If
            TrackNo += 1
        Catch ex As Exception
        End Try

    End Sub

End Class
