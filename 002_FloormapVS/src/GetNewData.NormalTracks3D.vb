' Turns the rows of TrackData from a 3D scan into one track's gap list (NotsArr) and defect list
' (DefectArr) inside TankData, then strips unused defect slots. FillNormalTracks3D walks the
' readings from row 16 in fixed-size blocks. Where the distance in column 0 jumps between blocks,
' it appends a gap. For each channel group it keeps the largest value from Single_defect_check and
' records a defect when that value reaches importThreshold. DefectArr is sized up front, so empty
' slots stay at Loss 0 until RemoveZeroDefectsInArray removes them. In append mode the defects go
' onto the existing DefectArr and the gap list is left alone.
Imports System.Data.SqlClient
Imports Newtonsoft.Json

Partial Public Class GetNewData



    ''' <summary>
    ''' Any exception is swallowed by the outer Catch, which leaves the track only partly filled. If
    ''' that happens, Length is not set and the zero-loss slots are not stripped.
    ''' </summary>
    Private Sub FillNormalTracks3D(ByVal row As Integer, ByVal Plate As Integer, ByVal TrackNo As Integer, ByVal FromDatum As Boolean, ByVal TDcountReturn As Integer, ByVal surface As Common.SurfaceType, ByVal appendDefects_3D As Boolean)
        Try
            ' This value becomes the Type of every defect recorded below.
            MachineName = "3D"
            Dim NextJ As Integer, JMoveOn As Integer, IncJMoveOn As Integer, Start As Integer, NotsID As Integer
            If appendDefects_3D = False Then
                ReDim TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).DefectArr(0)
            End If

            Dim NewStart As Single = 0
            Dim RowNumber As Integer = CInt(TrackData(3)(2))
            JMoveOn = 16

            ' Row 16 is the first reading row, and column 0 is read as its distance. NextJ always
            ' holds the distance at the start of the block being processed.
            NextJ = TrackData(16)(0)
            If appendDefects_3D = False Then
                ReDim TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).DefectArr(0)
                ReDim TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(0)
            End If
            Dim StartChannel As Integer = CInt(GetTrackDataValue(1, 2))

            Dim EndChannel As Integer = CInt(GetTrackDataValue(3, 2))

            ' The first gap entry is rebuilt only on a fresh fill. Append mode keeps the existing
            ' NotsArr.
            If appendDefects_3D = False Then
                If TankData.Tank.Row(row).Plates(Plate).ScanMethod = "Raster" Then
                    ' TrackNo is zero-based, since TrackNumber stores TrackNo + 1. A remainder of
                    ' 0 therefore means the stored 1-based track number is odd.
                    If Math.IEEERemainder(TrackNo, 2) = 0 Then  ' odd number
                        TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(0).Ends = CInt(NextJ - NewStart)
                    Else  'even numbers
                        Dim len As Integer = TrackData.Length
                        Dim rowOfdefect As Integer
                        Try
                            ' On the other raster tracks, the first gap ends at the last row's
                            ' distance. If that row cannot be converted, DefaultStartOffset_3D is
                            ' used instead.
                            rowOfdefect = CInt(TrackData(len - 1)(0))
                        Catch ex As Exception
                            rowOfdefect = Common.CommonAtt.DefaultStartOffset_3D
                        End Try

                        TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(0).Ends = CInt(rowOfdefect - NewStart)

                    End If
                Else
                    TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(0).Ends = CInt(NextJ - NewStart)
                End If
                TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(0).Start = 0
                TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(0).TrackNumber = TrackNo + 1
                ' NotsID is never assigned, so this first entry always gets ID 0.
                TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(0).ID = NotsID
                TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NoOfReadings = TDcountReturn
                TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).IsVirtual = False
            End If

            Start = 0
            IncJMoveOn = 0
            Dim i As Integer, k As Integer, L As Integer, m As Integer, x As Integer, n2 As Integer, Sum As Integer, FifteenMMCount As Integer
            Dim n As Integer = TrackData.Length
            Dim p As Integer = 0
            If appendDefects_3D Then
                ' In append mode, new defects are written after the existing ones. The array then
                ' grows by no_defects_in_plate_temp slots beyond its current length.
                p = TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).DefectArr.Length
            Else
                p = 0
            End If
            If appendDefects_3D Then
                ReDim Preserve TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).DefectArr(TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).DefectArr.Length + Common.CommonAtt.no_defects_in_plate_temp)
            Else
                ReDim TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).DefectArr(Common.CommonAtt.no_defects_in_plate_temp)
            End If

            ' The loop counter is overwritten at the bottom, so the step only affects the bound
            ' check. The real position is JMoveOn. For example, with a block of 15 and n = 50,
            ' blocks start at rows 16 and 31. The loop then ends, because i reaches 60.
            For i = 16 To n Step Common.CommonAtt.NumberOfReadingsPerDefectBlock_3D
                FifteenMMCount = Common.CommonAtt.NumberOfReadingsPerDefectBlock_3D
                ' With a block size of zero, the loop moves one reading at a time. IncJMoveOn
                ' counts how far it moved, so the next jump test can compare against the last
                ' block start.
                If FifteenMMCount = 0 Then  ' prevent invlid loop counts
                    i += 1
                    JMoveOn += 1
                    NextJ = TrackData(JMoveOn + 1)(0)
                    IncJMoveOn += 1
                    Continue For
                End If
                Dim bCheckForJump As Boolean
                ' Jump detection runs only on a fresh fill and only when the first row of the next
                ' block exists.
                If Not appendDefects_3D AndAlso FifteenMMCount + JMoveOn < TrackData.Length Then

                    Try
                        Try
                            If FromDatum Then
                                ' When distances rise from the datum, there is a jump if the next
                                ' block starts more than NotJumpTrigger_3D past this block's
                                ' start. For example, with starts of 100 and 500 and a trigger of
                                ' 50, 500 > 150 is a jump.
                                bCheckForJump = Convert.ToInt32(TrackData(FifteenMMCount + JMoveOn)(0)) > Convert.ToInt32(TrackData(FifteenMMCount + JMoveOn - IncJMoveOn - Common.CommonAtt.NumberOfReadingsPerDefectBlock_3D)(0)) + Common.CommonAtt.NotJumpTrigger_3D
                            Else
                                ' When distances fall, the test is mirrored: this block's start
                                ' must exceed the next block's start plus the trigger.
                                bCheckForJump = Convert.ToInt32(TrackData(FifteenMMCount + JMoveOn - Common.CommonAtt.NumberOfReadingsPerDefectBlock_3D)(0)) > Convert.ToInt32(TrackData(FifteenMMCount + JMoveOn)(0)) + Common.CommonAtt.NotJumpTrigger_3D
                            End If
                        Catch ex As Exception

                        End Try
                    Catch ex As Exception
                        bCheckForJump = False
                    End Try

                    If bCheckForJump Then

                        Dim NotLength As Integer

                        Try
                            ' If NotsArr was never created, Length throws. The array is then
                            ' created with one element, and the new gap goes at index 1.
                            NotLength = TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr.Length - 1
                        Catch

                            ReDim TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(0)

                            NotLength = 0

                        End Try
                        ReDim Preserve TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(NotLength + 1)

                        ' Start is always the smaller distance. With rising distances that is this
                        ' block's start, and with falling distances it is the next block's start.
                        If FromDatum Then
                            TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(NotLength + 1).Ends = Convert.ToInt32(TrackData(FifteenMMCount + JMoveOn)(0))
                            TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(NotLength + 1).Start = Convert.ToInt32(TrackData(FifteenMMCount + JMoveOn - Common.CommonAtt.NumberOfReadingsPerDefectBlock_3D)(0))

                        Else
                            TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(NotLength + 1).Start = CInt(Convert.ToInt32(TrackData(FifteenMMCount + JMoveOn)(0)) - NewStart)
                            TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(NotLength + 1).Ends = CInt(Convert.ToInt32(TrackData(FifteenMMCount + JMoveOn - Common.CommonAtt.NumberOfReadingsPerDefectBlock_3D)(0)) - NewStart)
                        End If


                        TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(NotLength + 1).TrackNumber = TrackNo + 1
                        TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(NotLength + 1).ID = NotLength + 1

                    End If
                End If
                IncJMoveOn = 0
                Dim DefectStart As Integer = CInt(TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr(0).Start - NewStart)

                ' Each pass covers one group of NumberOfChannelsToConsume adjacent channels, and
                ' Sum ends as the maximum over the whole group and block.
                For j2 As Integer = Common.CommonAtt.ChannelStart_3D To Common.CommonAtt.ChannelEnd_3D Step Common.CommonAtt.NumberOfChannelsToConsume

                    Sum = 0
                    m = 0
                    L = 0
                    x = 0
                    n2 = 0
                    k = 0
                    Start = FifteenMMCount
                    For ChannelLoopAcross = 0 To Common.CommonAtt.NumberOfChannelsToConsume - 1

                        For L = JMoveOn To FifteenMMCount + JMoveOn - 1


                            ' The last row of TrackData is never read as a reading.
                            If L < TrackData.Length - 1 Then
                                Try
                                    m = CInt(TrackData(L)(j2 + ChannelLoopAcross))
                                Catch
                                    m = 0
                                End Try

                                x += 1
                                ' This replaces the value just read from the channel. Only
                                ' Single_defect_check's result takes part in the maximum.
                                m = Single_defect_check(Start, n2, L, j2, k)
                                If m > Sum Then
                                    Sum = m
                                End If
                                n2 += 1
                            End If
                        Next L
                    Next ChannelLoopAcross
                    ' k was reset to 0 and is passed only to Single_defect_check. This count
                    ' therefore rises only when that call leaves k above zero and a positive
                    ' maximum was found.
                    If (k > 0) And (Sum > 0) Then
                        Common.CommonAtt.fifteen_mm_of_defect_to_remove_count += 1
                    End If
                    k = 0
                    ' p counts the defects written so far. Slots after p keep Loss 0 and are
                    ' dropped at the end of the method.
                    If Sum >= Common.CommonAtt.importThreshold Then
                        p += 1
                        Dim NotLength As Integer
                        Try
                            NotLength = TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).NotsArr.Length - 1
                        Catch
                            NotLength = 0
                        End Try
                        x = 0

                        TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).DefectArr(p - 1).Loss = Sum
                        TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).DefectArr(p - 1).Distance = NextJ
                        ' Channel is the group index. For example, with ChannelStart_3D 4 and
                        ' groups of 2, j2 = 8 gives channel 2.
                        TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).DefectArr(p - 1).Channel = CInt((j2 - Common.CommonAtt.ChannelStart_3D) / Common.CommonAtt.NumberOfChannelsToConsume)
                        TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).DefectArr(p - 1).Type = MachineName
                        If surface = Common.SurfaceType.Top Then
                            ' Top-surface defects are marked 100, and all other surfaces are
                            ' marked 0.
                            TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).DefectArr(p - 1).TopOrBottom = 100
                        Else
                            TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).DefectArr(p - 1).TopOrBottom = 0
                        End If
                    End If

                Next
                JMoveOn = JMoveOn + FifteenMMCount
                ' JMoveOn now points at the next block's first row. NextJ takes that row's
                ' distance, so every defect in a block gets the distance of the block's first
                ' reading.
                If JMoveOn >= TrackData.Length Then Exit For
                NextJ = TrackData(JMoveOn)(0)
                i = JMoveOn - 1

            Next

            ' Track length is the last row's distance when measuring from the datum. Otherwise it
            ' is the first reading's distance, which is the largest when distances fall.
            If FromDatum Then
                TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).Length = Convert.ToInt32(GetTrackDataValue(TrackData.Length - 1, 0))
            Else
                TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).Length = Convert.ToInt32(GetTrackDataValue(16, 0))
            End If
            TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).DefectArr = RemoveZeroDefectsInArray(TankData.Tank.Row(row).Plates(Plate).Track(TrackNo).DefectArr)

            TrackNo += 1
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Removes runs of Loss = 0 entries from the defect list and returns a new array. The caller
    ''' stores that array back in place of the original.
    ''' </summary>
    Public Function RemoveZeroDefectsInArray(ByRef DefectList() As DataStruct.Defect) As DataStruct.Defect()

        Dim arrList As List(Of DataStruct.Defect) = DefectList.ToList

        Dim NullIndex As Integer = 0
        Dim NullDefectsCount As Integer = 0
        If arrList IsNot Nothing Then
            Dim i As Integer = 0
            If arrList.Count > 0 Then
                Try
                    ' Consecutive zero-loss entries are counted from NullIndex. When a nonzero
                    ' entry ends the run, the whole run is removed at once. i is then moved back
                    ' by the run length so it points at that nonzero entry again. For example,
                    ' [0,0,7] becomes [7].
                    While i < arrList.Count
                        If arrList(i).Loss = 0 Then
                            If NullDefectsCount = 0 Then NullIndex = i
                            NullDefectsCount += 1
                        Else
                            If NullDefectsCount > 0 Then
                                arrList.RemoveRange(NullIndex, NullDefectsCount)
                                i -= NullDefectsCount
                                NullIndex = i
                            End If
                            NullDefectsCount = 0
                        End If
                        i += 1
                    End While
                Catch ex As Exception

                End Try
            End If
            ' A run that reaches the end is cut by one less than its length. For example, [5,0,0]
            ' removes one entry and returns [5,0].
            If NullDefectsCount > 0 Then
                If NullIndex + NullDefectsCount - 1 > arrList.Count Then
                    arrList.RemoveRange(NullIndex, arrList.Count - 1 - NullIndex)
                Else
                    arrList.RemoveRange(NullIndex, NullDefectsCount - 1)
                End If

            End If
            NullIndex = i
            NullDefectsCount = 0
        End If
        Return arrList.ToArray
    End Function
    ''' <summary>
    ''' Same run-based removal as the Defect overload, applied to TransDefect entries by their Loss.
    ''' </summary>
    Public Function RemoveZeroDefectsInArray(ByRef DefectList() As DataStruct.TransDefect) As DataStruct.TransDefect()
        Dim arrList As List(Of DataStruct.TransDefect) = DefectList.ToList

        Dim NullIndex As Integer = 0
        Dim NullDefectsCount As Integer = 0
        If arrList IsNot Nothing Then
            Dim i As Integer = 0
            If arrList.Count > 0 Then
                Try
                    While i < arrList.Count
                        If arrList(i).Loss = 0 Then
                            If NullDefectsCount = 0 Then NullIndex = i
                            NullDefectsCount += 1
                        Else
                            If NullDefectsCount > 0 Then
                                arrList.RemoveRange(NullIndex, NullDefectsCount)
                                i -= NullDefectsCount
                                NullIndex = i
                            End If
                            NullDefectsCount = 0
                        End If
                        i += 1
                    End While
                Catch ex As Exception

                End Try
            End If
            If NullDefectsCount > 0 Then
                If NullIndex + NullDefectsCount - 1 > arrList.Count Then
                    arrList.RemoveRange(NullIndex, arrList.Count - 1 - NullIndex)
                Else
                    arrList.RemoveRange(NullIndex, NullDefectsCount - 1)
                End If

            End If
            NullIndex = i
            NullDefectsCount = 0
        End If
        Return arrList.ToArray
    End Function

End Class
