''' <summary>
''' Keeps the tank's loss-band counters in step with edits to the defect arrays of tank plates and
''' annular tracks. The counters live in TankData.Tank.Stats as ten bands, from below 10 up to 90
''' and over. Every change goes through AddStats, which raises or lowers the single counter that a
''' loss value falls into; ModifyStats and the edit methods pair a decrement for the old loss with
''' an increment for the new one. The bulk deletes clear out-of-range defects and compact each
''' array, while the selection and single-defect editors zero Loss, Channel and Distance in place.
''' Those editors take their indexes from the shared EditData.EditDataTemp selection and
''' Common.CommonAtt flags, and match the display rectangles in SinglePlateStruct to the data arrays
''' by position.
''' </summary>
Public Class EditDataStats

    ''' <summary>
    ''' Maps the transverse flag to the label "transverse" or "track"; ModifyStats lower-cases the
    ''' result into a local.
    ''' </summary>
    Private Function TrackType(istransverse As Boolean) As String
        If istransverse = True Then
            Return "transverse"
        Else
            Return "track"
        End If
    End Function
    ''' <summary>
    ''' Clamps a counter: any value at or below Threshold comes back as 0, and anything above it is
    ''' returned unchanged. With Threshold 0, a counter that was just decremented from 0 to -1
    ''' returns to 0, and 0 itself also returns 0.
    ''' </summary>
    Private Function CheckNegativeStatistic(Val As Integer, Threshold As Integer) As Integer
        If Val <= Threshold Then
            Return 0
        Else
            Return Val
        End If
    End Function
    ''' <summary>
    ''' Moves one count from the band of OldLoss to the band of NewLoss. The first Select lowers the
    ''' old band and clamps it at zero; the increment for the new band then comes from AddStats with
    ''' Subtract False. Example: OldLoss 45 and NewLoss 62 lower S4050 by one and raise S6070 by
    ''' one. ApplyEditDefect calls this before it writes the new loss, so OldLoss must still be the
    ''' value stored in the defect.
    ''' </summary>
    Public Sub ModifyStats(Row As Integer, plate As Integer, track As String, OldLoss As Integer, NewLoss As Integer, IsTransverse As Boolean)
        Dim stats As New Statistics
        Dim rows As Integer = TankData.Tank.Row.Length
        Dim track_type As String = TrackType(IsTransverse).ToLower()
        Try
            ' Bands are ten wide with inclusive bounds, the same as in AddStats: 10 To 19 lands in
            ' S1020, and 20 starts S2030. Anything under 10, including negative values, goes to
            ' S010, and Case Else takes 90 and above, even values past 100.
            Select Case OldLoss
                Case < 10
                    TankData.Tank.Stats.S010 -= 1
                    TankData.Tank.Stats.S010 = CheckNegativeStatistic(TankData.Tank.Stats.S010, 0)
                Case 10 To 19
                    TankData.Tank.Stats.S1020 -= 1
                    TankData.Tank.Stats.S1020 = CheckNegativeStatistic(TankData.Tank.Stats.S1020, 0)
                Case 20 To 29
                    TankData.Tank.Stats.S2030 -= 1
                    TankData.Tank.Stats.S2030 = CheckNegativeStatistic(TankData.Tank.Stats.S2030, 0)
                Case 30 To 39
                    TankData.Tank.Stats.S3040 -= 1
                    TankData.Tank.Stats.S3040 = CheckNegativeStatistic(TankData.Tank.Stats.S3040, 0)
                Case 40 To 49
                    TankData.Tank.Stats.S4050 -= 1
                    TankData.Tank.Stats.S4050 = CheckNegativeStatistic(TankData.Tank.Stats.S4050, 0)
                Case 50 To 59
                    TankData.Tank.Stats.S5060 -= 1
                    TankData.Tank.Stats.S5060 = CheckNegativeStatistic(TankData.Tank.Stats.S5060, 0)
                Case 60 To 69
                    TankData.Tank.Stats.S6070 -= 1
                    TankData.Tank.Stats.S6070 = CheckNegativeStatistic(TankData.Tank.Stats.S6070, 0)
                Case 70 To 79
                    TankData.Tank.Stats.S7080 -= 1
                    TankData.Tank.Stats.S7080 = CheckNegativeStatistic(TankData.Tank.Stats.S7080, 0)
                Case 80 To 89
                    TankData.Tank.Stats.S8090 -= 1
                    TankData.Tank.Stats.S8090 = CheckNegativeStatistic(TankData.Tank.Stats.S8090, 0)
                Case Else
                    TankData.Tank.Stats.S90100 -= 1
                    TankData.Tank.Stats.S90100 = CheckNegativeStatistic(TankData.Tank.Stats.S90100, 0)
            End Select
        Catch ex As Exception
        End Try
        ' The empty Catch above means a failure in the decrement still lets the increment run. The
        ' increment is chosen by NewLoss alone; the other arguments do not change which counter
        ' moves.
        Dim ED As New EditData
        AddStats(False, NewLoss, EditData.EditDataTemp.Row, EditData.EditDataTemp.Plate, track, IsTransverse)

    End Sub

    ''' <summary>
    ''' Each pass writes A(index + 1) into A(index), so the element after index moves down one slot;
    ''' when index is the last slot, the loop exits before writing. A is passed ByVal, so the ReDim
    ''' Preserve rebinds only this method's copy of the reference, while element writes reach the
    ''' caller's array.
    ''' </summary>
    Private Sub RemoveStats(A() As DataStruct.Info, index As Integer)
        For i As Integer = index To A.Length - 1
            If index + 1 > A.Length - 1 Then Exit For Else A(index) = A(index + 1)
        Next
        ReDim Preserve A(A.Length - 1)
    End Sub

    ' To be running anytime u add or remove statistics.
    Public Sub AddStats(Subtract As Boolean, NewLoss As Integer, Track As Integer, Row As Integer, Plate As Integer, istransverse As Boolean)

        ' NewLoss alone picks the counter; the Track, Row, Plate and istransverse arguments do not
        ' enter the choice, so callers pass whatever indexes they hold. Subtract False adds one,
        ' and Subtract True removes one but never lets the counter go under zero. Example: NewLoss
        ' 37 with Subtract True leaves S3040 at 0 when it is 0, and turns 4 into 3.
        Select Case NewLoss
            Case < 10
                If Subtract = False Then
                    TankData.Tank.Stats.S010 += 1
                Else
                    ' The counter is checked for at least 1 before lowering, so a counter at 0 is
                    ' written back as 0 instead of going to -1. Every band below repeats this
                    ' rule.
                    If TankData.Tank.Stats.S010 >= 1 Then
                        TankData.Tank.Stats.S010 -= 1
                    Else
                        TankData.Tank.Stats.S010 = 0
                    End If
                End If
            Case 10 To 19
                If Subtract = False Then
                    TankData.Tank.Stats.S1020 += 1
                Else
                    If TankData.Tank.Stats.S1020 >= 1 Then
                        TankData.Tank.Stats.S1020 -= 1
                    Else
                        TankData.Tank.Stats.S1020 = 0
                    End If
                End If
            Case 20 To 29
                If Subtract = False Then
                    TankData.Tank.Stats.S2030 += 1
                Else
                    If TankData.Tank.Stats.S2030 >= 1 Then
                        TankData.Tank.Stats.S2030 -= 1
                    Else
                        TankData.Tank.Stats.S2030 = 0
                    End If
                End If
            Case 30 To 39
                If Subtract = False Then
                    TankData.Tank.Stats.S3040 += 1
                Else
                    If TankData.Tank.Stats.S3040 >= 1 Then
                        TankData.Tank.Stats.S3040 -= 1
                    Else
                        TankData.Tank.Stats.S3040 = 0
                    End If
                End If
            Case 40 To 49
                If Subtract = False Then
                    TankData.Tank.Stats.S4050 += 1
                Else
                    If TankData.Tank.Stats.S4050 >= 1 Then
                        TankData.Tank.Stats.S4050 -= 1
                    Else
                        TankData.Tank.Stats.S4050 = 0
                    End If
                End If
            Case 50 To 59
                If Subtract = False Then
                    TankData.Tank.Stats.S5060 += 1
                Else
                    If TankData.Tank.Stats.S5060 >= 1 Then
                        TankData.Tank.Stats.S5060 -= 1
                    Else
                        TankData.Tank.Stats.S5060 = 0
                    End If
                End If
            Case 60 To 69
                If Subtract = False Then
                    TankData.Tank.Stats.S6070 += 1
                Else
                    If TankData.Tank.Stats.S6070 >= 1 Then
                        TankData.Tank.Stats.S6070 -= 1
                    Else
                        TankData.Tank.Stats.S6070 = 0
                    End If
                End If
            Case 70 To 79
                If Subtract = False Then
                    TankData.Tank.Stats.S7080 += 1
                Else
                    If TankData.Tank.Stats.S7080 >= 1 Then
                        TankData.Tank.Stats.S7080 -= 1
                    Else
                        TankData.Tank.Stats.S7080 = 0
                    End If
                End If
            Case 80 To 89
                If Subtract = False Then
                    TankData.Tank.Stats.S8090 += 1
                Else
                    If TankData.Tank.Stats.S8090 >= 1 Then
                        TankData.Tank.Stats.S8090 -= 1
                    Else
                        TankData.Tank.Stats.S8090 = 0
                    End If
                End If
            ' Case Else collects every loss of 90 or more, so values past 100 also count in
            ' S90100.
            Case Else
                If Subtract = False Then
                    TankData.Tank.Stats.S90100 += 1
                Else
                    If TankData.Tank.Stats.S90100 >= 1 Then
                        TankData.Tank.Stats.S90100 -= 1
                    Else
                        TankData.Tank.Stats.S90100 = 0
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Removes every annular defect whose loss lies outside LowerThreshold..UpperThreshold, keeping
    ''' both bounds. Example: bounds 20 and 80 remove losses 15 and 85 but keep 20, 50 and 80. For
    ''' each track, the first pass lowers the loss counter and resets the entry with Array.Clear.
    ''' The second pass copies the surviving entries into a new array that replaces the old one.
    ''' Label1 shows which annular is being worked on.
    ''' </summary>
    Public Sub DeleteAllDefectsInRange_ANNULAR(LowerThreshold As Integer, UpperThreshold As Integer, ByRef Label1 As Label)
        For i = 0 To TankData.Annular_tracks.Annular.Length - 1
            Try
                Label1.Text = "Please wait..." & vbCrLf & "Deleting defects below " & LowerThreshold & "% and above " & UpperThreshold & "% on Annular " & i
                Label1.Update()
                ' DoEvents lets the form repaint the label and stay responsive while the nested
                ' loops run on the UI thread.
                Application.DoEvents()
                Dim newInd As Integer
                Dim CounterD As Integer 'Loss Counter
                Dim tempInfoDefAN() As DataStruct.Defect
                Try
                    ' A track whose DefectArr is Nothing throws on .Length; the empty Catch for
                    ' that track skips it and moves to the next one.
                    For i_track = 0 To TankData.Annular_tracks.Annular(i).Annular_track.Length - 1
                        Try
                            For iInner = 0 To TankData.Annular_tracks.Annular(i).Annular_track(i_track).DefectArr.Length - 1

                                If TankData.Annular_tracks.Annular(i).Annular_track(i_track).DefectArr(iInner).Loss > UpperThreshold Or TankData.Annular_tracks.Annular(i).Annular_track(i_track).DefectArr(iInner).Loss < LowerThreshold Then
                                    ' Subtract True takes this loss out of its band before the
                                    ' entry is wiped, since after Array.Clear the loss reads 0.
                                    AddStats(True, TankData.Annular_tracks.Annular(i).Annular_track(i_track).DefectArr(iInner).Loss, 1, 1, i_track, False)
                                    ' Array.Clear with length 1 resets this one Defect to its
                                    ' default value, so Distance, Channel and Loss all become
                                    ' zero; the compaction below finds cleared entries by that
                                    ' pattern. Clearing inside the loop does not shift indexes, so
                                    ' iInner stays valid.
                                    Array.Clear(TankData.Annular_tracks.Annular(i).Annular_track(i_track).DefectArr, iInner, 1)
                                    CounterD += 1
                                End If

                            Next
                            'If there is a defect that needs to be deleted
                            If CounterD > 0 Then
                                ' ReDim takes an upper bound, so the new array holds Length -
                                ' CounterD + 1 slots. Example: 10 entries with 3 cleared give
                                ' upper bound 7, which is eight slots. The seven survivors fill
                                ' indexes 0 to 6, and index 7 keeps the default value.
                                ReDim tempInfoDefAN(TankData.Annular_tracks.Annular(i).Annular_track(i_track).DefectArr.Length - CounterD)
                                newInd = 0
                                For iInner = 0 To TankData.Annular_tracks.Annular(i).Annular_track(i_track).DefectArr.Length - 1
                                    ' An entry counts as removed when Distance, Channel and Loss
                                    ' all equal their defaults; an original defect that has all
                                    ' three at zero is dropped here as well.
                                    If TankData.Annular_tracks.Annular(i).Annular_track(i_track).DefectArr(iInner).Distance = Nothing And TankData.Annular_tracks.Annular(i).Annular_track(i_track).DefectArr(iInner).Channel = Nothing And TankData.Annular_tracks.Annular(i).Annular_track(i_track).DefectArr(iInner).Loss = Nothing Then
                                    Else
                                        tempInfoDefAN(newInd) = TankData.Annular_tracks.Annular(i).Annular_track(i_track).DefectArr(iInner) 'put the info into the temp array
                                        newInd += 1
                                    End If
                                Next iInner
                                ' Replacing the array reference is what removes the cleared
                                ' entries from the track; survivors keep their relative order.
                                TankData.Annular_tracks.Annular(i).Annular_track(i_track).DefectArr = tempInfoDefAN 'assign the temp array to the array that needs to be deleted from
                            End If
                            ' The counter is per track; resetting it here keeps the next track's
                            ' array size from including this track's removals.
                            CounterD = 0 'reset the loss counter
                        Catch

                        End Try
                    Next i_track
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
                Application.DoEvents()
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try

        Next i

    End Sub

    ''' <summary>
    ''' Same range rule as the annular version, applied to every plate of every row: bounds are
    ''' kept, and losses above UpperThreshold or below LowerThreshold are removed. For each plate,
    ''' the track and transverse defect arrays in TankData are cleared and compacted. The matching
    ''' entries of SinglePlateStruct.EditPlate are then cleared in place, without compaction. Each
    ''' section has its own Try, so a failure in one section does not stop the others or the next
    ''' plate.
    ''' </summary>
    Public Sub DeleteAllDefectsInRange(LowerThreshold As Integer, UpperThreshold As Integer, ByRef Label1 As Label)
        For i = 0 To TankData.Tank.Row.Length - 1
            'Checks each plate
            For j = 0 To TankData.Tank.Row(i).Plates.Length - 1
                Try
                    Label1.Text = "Please wait..." & vbCrLf & "Deleting defects below " & LowerThreshold & "% and above " & UpperThreshold & "% on Row " & i & ", Plate " & j
                    Label1.Update()
                    Application.DoEvents()
                    Dim Counter As Integer 'Loop Counter
                    Dim ID As Integer
                    Dim newInd As Integer
                    Dim isTransverse As Boolean 'Transverse Boolean
                    Dim CounterD As Integer 'Loss Counter
                    Dim tempInfoDefPLT() As DataStruct.Defect 'Temp array to track
                    Dim tempInfoDefTrans() As DataStruct.TransDefect 'Temp array to transverse
                    Try 'Checks each track in each plate
                        For IT = 0 To TankData.Tank.Row(i).Plates(j).Track.Length - 1
                            Try
                                ' ID is declared outside the loop and reused as the loop variable
                                ' here and in the sections below.
                                For ID = 0 To TankData.Tank.Row(i).Plates(j).Track(IT).DefectArr.Length - 1 'Checks each Defect in each track of each plate
                                    If TankData.Tank.Row(i).Plates(j).Track(IT).DefectArr(ID).Loss > UpperThreshold Or TankData.Tank.Row(i).Plates(j).Track(IT).DefectArr(ID).Loss < LowerThreshold Then
                                        ' Lowering the band comes before Array.Clear because the
                                        ' loss is read from the entry that the next line wipes.
                                        AddStats(True, TankData.Tank.Row(i).Plates(j).Track(IT).DefectArr(ID).Loss, i, j, IT, False)
                                        Array.Clear(TankData.Tank.Row(i).Plates(j).Track(IT).DefectArr, ID, 1)
                                        CounterD += 1
                                    End If
                                Next ID
                                If CounterD > 0 Then 'Puts values into temp array if nesesarry.
                                    ' Upper bound Length - CounterD gives one slot more than the
                                    ' survivors; the final slot is left at its default value, the
                                    ' same pattern that marks a cleared entry.
                                    ReDim tempInfoDefPLT(TankData.Tank.Row(i).Plates(j).Track(IT).DefectArr.Length - CounterD)
                                    newInd = 0
                                    For Counter = 0 To TankData.Tank.Row(i).Plates(j).Track(IT).DefectArr.Length - 1
                                        ' Distance, Channel and Loss all at their defaults is the
                                        ' mark left by Array.Clear; such entries are not copied.
                                        If TankData.Tank.Row(i).Plates(j).Track(IT).DefectArr(Counter).Distance = Nothing And TankData.Tank.Row(i).Plates(j).Track(IT).DefectArr(Counter).Channel = Nothing And TankData.Tank.Row(i).Plates(j).Track(IT).DefectArr(Counter).Loss = Nothing Then
                                        Else
                                            tempInfoDefPLT(newInd) = TankData.Tank.Row(i).Plates(j).Track(IT).DefectArr(Counter)
                                            newInd += 1
                                        End If
                                    Next Counter
                                    ' The compacted array replaces the plate track's array, so
                                    ' later index-based lookups see the shorter list.
                                    TankData.Tank.Row(i).Plates(j).Track(IT).DefectArr = tempInfoDefPLT
                                End If
                                CounterD = 0
                            Catch

                            End Try
                        Next IT
                    Catch ex As Exception
                    End Try
                    ' Transverse arrays hold TransDefect values and use their own temp array, but
                    ' follow the same clear-then-compact steps. AddStats gets istransverse True
                    ' here, which does not change the counter chosen.
                    Try 'Checks each Transverse in each plate
                        For It = 0 To TankData.Tank.Row(i).Plates(j).Transverse.Length - 1
                            Try

                                For ID = 0 To TankData.Tank.Row(i).Plates(j).Transverse(It).DefectArr.Length - 1 'Checks each Defect in each transvers of each plate
                                    If TankData.Tank.Row(i).Plates(j).Transverse(It).DefectArr(ID).Loss > UpperThreshold Or TankData.Tank.Row(i).Plates(j).Transverse(It).DefectArr(ID).Loss < LowerThreshold Then
                                        AddStats(True, TankData.Tank.Row(i).Plates(j).Transverse(It).DefectArr(ID).Loss, i, j, It, True)
                                        Array.Clear(TankData.Tank.Row(i).Plates(j).Transverse(It).DefectArr, ID, 1)
                                        CounterD += 1
                                    End If
                                Next ID
                                If CounterD > 0 Then 'Puts values into temp array if nesesarry.
                                    ReDim tempInfoDefTrans(TankData.Tank.Row(i).Plates(j).Transverse(It).DefectArr.Length - CounterD)
                                    newInd = 0
                                    For Counter = 0 To TankData.Tank.Row(i).Plates(j).Transverse(It).DefectArr.Length - 1
                                        If TankData.Tank.Row(i).Plates(j).Transverse(It).DefectArr(Counter).Distance = Nothing And TankData.Tank.Row(i).Plates(j).Transverse(It).DefectArr(Counter).Channel = Nothing And TankData.Tank.Row(i).Plates(j).Transverse(It).DefectArr(Counter).Loss = Nothing Then
                                        Else
                                            tempInfoDefTrans(newInd) = TankData.Tank.Row(i).Plates(j).Transverse(It).DefectArr(Counter)
                                            newInd += 1
                                        End If
                                    Next Counter
                                    TankData.Tank.Row(i).Plates(j).Transverse(It).DefectArr = tempInfoDefTrans
                                End If
                                CounterD = 0
                            Catch ex As Exception
                            End Try
                        Next It
                    Catch
                    End Try
                    Dim Splate As New SinglePlateStruct
                    ' This pass works on the plate held for display, not the tank data, and does
                    ' not use i or j, so it repeats for every plate against the same EditPlate.
                    ' Matching entries are reset in place and stay in the array. A cleared entry
                    ' has Loss 0, so with a LowerThreshold above 0 it matches again on later
                    ' passes, with no further effect. No counters change here, since the tank pass
                    ' already lowered them.
                    Try 'Loop through all the track in the Plate structure. NOT TANK DATA.
                        For IT = 0 To SinglePlateStruct.EditPlate.Track.Length - 1
                            For ID = 0 To SinglePlateStruct.EditPlate.Track(IT).Defects.Length - 1
                                If SinglePlateStruct.EditPlate.Track(IT).Defects(ID).Loss > UpperThreshold Or SinglePlateStruct.EditPlate.Track(IT).Defects(ID).Loss < LowerThreshold Then
                                    ' Array.Clear resets the entry, and the assignment of Nothing
                                    ' that follows sets it to that same default value.
                                    Array.Clear(SinglePlateStruct.EditPlate.Track(IT).Defects, ID, 1)
                                    SinglePlateStruct.EditPlate.Track(IT).Defects(ID) = Nothing
                                End If
                            Next ID
                        Next IT
                    Catch ex As Exception
                    End Try
                    Try 'Loop through all the Transverse in the Plate structure. NOT TANK DATA.
                        For It = 0 To SinglePlateStruct.EditPlate.Trans.Length - 1
                            For ID = 0 To SinglePlateStruct.EditPlate.Trans(It).Defects.Length - 1
                                If SinglePlateStruct.EditPlate.Trans(It).Defects(ID).Loss > UpperThreshold Or SinglePlateStruct.EditPlate.Trans(It).Defects(ID).Loss < LowerThreshold Then
                                    Array.Clear(SinglePlateStruct.EditPlate.Trans(It).Defects, ID, 1)
                                    SinglePlateStruct.EditPlate.Trans(It).Defects(ID) = Nothing
                                End If
                            Next ID
                        Next It
                    Catch ex As Exception
                    End Try
                    ' Yields to the message loop once per plate so the label text for the next
                    ' plate can show.
                    Application.DoEvents()
                Catch ex As Exception
                End Try
            Next j
        Next i
    End Sub
    ''' <summary>
    ''' Selects what AdjustDefectsInSelectedArea does to each defect inside the rectangle. Delete
    ''' lowers its loss band and zeroes Loss, Channel and Distance. ChangeTopBottom sets TopOrBottom
    ''' to Common.CommonAtt.SurfaceOriginApplyVal.
    ''' </summary>
    Public Enum OperationInSelectedArea
        Delete
        ChangeTopBottom
    End Enum
    ''' <summary>
    ''' Applies the chosen operation to every defect whose drawn rectangle lies wholly inside Area;
    ''' a rectangle that only overlaps the edge is left alone. Example: with Area from (10,10) to
    ''' (110,60), a 5×5 rectangle at (20,15) matches, while one starting at x 5 does not. Rectangles
    ''' from SinglePlateStruct are matched to the data arrays by track and defect index, so both
    ''' must stay in the same order. Deleted entries keep their slot, zeroed.
    ''' </summary>
    Public Sub AdjustDefectsInSelectedArea(Area As Rectangle, AdjustmentType As OperationInSelectedArea)
        ' In annular mode the rectangles come from SinglePlateStruct.PlateCoor, and the data comes
        ' from the annular ring given by Common.CommonAtt.AnnularIndex.
        If Common.CommonAtt.DrawAnnularPlate Then
            Dim Row = Common.CommonAtt.AnnularIndex
            Dim LoopStart As Integer
            Dim LoopEnd As Integer
            Dim LoopStep As Integer
            ' PlateToFront picks the track order: back to front when False, front to back when
            ' True. The order matters when a lookup fails, because the Catch below leaves the
            ' method and skips any tracks not yet visited.
            If Common.CommonAtt.PlateToFront = False Then
                LoopStart = SinglePlateStruct.PlateCoor.Track.Length - 1
                LoopEnd = 0
                LoopStep = -1
            Else
                LoopStart = 0
                LoopEnd = SinglePlateStruct.PlateCoor.Track.Length - 1
                LoopStep = 1
            End If
            For i = LoopStart To LoopEnd Step LoopStep
                Dim iInner As Integer
                Try
                    If TankData.Annular_tracks.Annular(Row).Annular_track(i).DefectArr Is Nothing Then 'If Info of that track = Nothing (null) then
                        Continue For
                    End If
                    iInner = TankData.Annular_tracks.Annular(Row).Annular_track(i).DefectArr.Length - 1
                Catch
                    ' Any error on the annular lookup, such as a track index past the end of
                    ' Annular_track, ends the whole method rather than just this track.
                    Exit Sub
                End Try
                ' Defects are walked from last to first; t indexes both the rectangle list and
                ' DefectArr.
                For t = iInner To 0 Step -1
                    If SinglePlateStruct.PlateCoor.Track(i).Defects(t).Rect.Left >= Area.Left AndAlso SinglePlateStruct.PlateCoor.Track(i).Defects(t).Rect.Right <= Area.Right AndAlso SinglePlateStruct.PlateCoor.Track(i).Defects(t).Rect.Top >= Area.Top AndAlso SinglePlateStruct.PlateCoor.Track(i).Defects(t).Rect.Bottom <= Area.Bottom Then
                        Try
                            Select Case AdjustmentType
                                Case OperationInSelectedArea.Delete
                                    Dim oldLoss As Integer = TankData.Annular_tracks.Annular(Row).Annular_track(i).DefectArr(t).Loss
                                    ' The counter for the old loss is lowered before the fields
                                    ' are zeroed, since afterwards the loss reads 0.
                                    AddStats(True, oldLoss, 0, 0, i, False)

                                    ' Zeroing Loss, Channel and Distance leaves the slot with the
                                    ' same pattern that the range-delete compaction treats as
                                    ' removed, without resizing the array.
                                    TankData.Annular_tracks.Annular(Row).Annular_track(i).DefectArr(t).Loss = Nothing
                                    TankData.Annular_tracks.Annular(Row).Annular_track(i).DefectArr(t).Channel = Nothing
                                    TankData.Annular_tracks.Annular(Row).Annular_track(i).DefectArr(t).Distance = Nothing
                                Case OperationInSelectedArea.ChangeTopBottom
                                    ' ChangeTopBottom leaves the counters alone, since the loss
                                    ' does not change.
                                    TankData.Annular_tracks.Annular(Row).Annular_track(i).DefectArr(t).TopOrBottom = Common.CommonAtt.SurfaceOriginApplyVal
                                Case Else
                            End Select
                        Catch

                        End Try
                    End If
                Next
            Next
        Else
            ' Outside annular mode, the plate comes from Form1.EditRow and Form1.EditPlate, used
            ' as they stand as indexes into TankData.Tank. The rectangles come from
            ' SinglePlateStruct.EditPlate.
            Dim Row As Integer = Form1.EditRow
            Dim Plate As Integer = Form1.EditPlate
            Dim tempPlate As SinglePlateStruct.SinglePlate = SinglePlateStruct.EditPlate

            ' Transverse defects are handled first, and only when they are shown, so hidden ones
            ' are neither deleted nor changed.
            If Common.CommonAtt.HideTransverse = False Then
                Dim t As Integer
                Dim TransLength As Integer
                Try
                    TransLength = SinglePlateStruct.EditPlate.Trans.Length - 1
                Catch
                    ' If EditPlate.Trans is Nothing, reading its Length throws and control jumps
                    ' straight to the track pass.
                    GoTo track
                End Try
                For i_trans = TransLength To 0 Step -1
                    Dim iInner As Integer
                    Try
                        If SinglePlateStruct.EditPlate.Trans(i_trans).Defects Is Nothing Then 'If Info of that track = Nothing (null) then
                            Continue For
                        End If
                        iInner = SinglePlateStruct.EditPlate.Trans(i_trans).Defects.Length - 1
                    Catch
                        Continue For
                    End Try
                    ' This transverse loop has no Try around its body, so an index error here
                    ' leaves the method before the track pass runs.
                    For t = iInner To 0 Step -1
                        If SinglePlateStruct.EditPlate.Trans(i_trans).Defects(t).Rect.Left >= Area.Left AndAlso SinglePlateStruct.EditPlate.Trans(i_trans).Defects(t).Rect.Right <= Area.Right AndAlso SinglePlateStruct.EditPlate.Trans(i_trans).Defects(t).Rect.Top >= Area.Top AndAlso SinglePlateStruct.EditPlate.Trans(i_trans).Defects(t).Rect.Bottom <= Area.Bottom Then
                            Select Case AdjustmentType
                                Case OperationInSelectedArea.Delete
                                    Dim oldLoss As Integer = TankData.Tank.Row(Row).Plates(Plate).Transverse(i_trans).DefectArr(t).Loss
                                    ' Only the old loss decides which counter drops; the
                                    ' EditDataTemp indexes passed along do not.
                                    AddStats(True, oldLoss, EditData.EditDataTemp.Row, EditData.EditDataTemp.Plate, EditData.EditDataTemp.Track, True)
                                    TankData.Tank.Row(Row).Plates(Plate).Transverse(i_trans).DefectArr(t).Loss = Nothing
                                    TankData.Tank.Row(Row).Plates(Plate).Transverse(i_trans).DefectArr(t).Channel = Nothing
                                    TankData.Tank.Row(Row).Plates(Plate).Transverse(i_trans).DefectArr(t).Distance = Nothing
                                Case OperationInSelectedArea.ChangeTopBottom
                                    TankData.Tank.Row(Row).Plates(Plate).Transverse(i_trans).DefectArr(t).TopOrBottom = Common.CommonAtt.SurfaceOriginApplyVal
                                Case Else
                            End Select
                        End If
                    Next
                Next
            End If
track:      Dim LoopStart As Integer
            Dim LoopEnd As Integer
            Dim LoopStep As Integer
            ' Same ordering rule as the annular branch, applied to the edited plate's tracks.
            If Common.CommonAtt.PlateToFront = False Then
                LoopStart = SinglePlateStruct.EditPlate.Track.Length - 1
                LoopEnd = 0
                LoopStep = -1
            Else
                LoopStart = 0
                LoopEnd = SinglePlateStruct.EditPlate.Track.Length - 1
                LoopStep = 1
            End If
            For i_track = LoopStart To LoopEnd Step LoopStep
                Dim iInner As Integer
                Try
                    If SinglePlateStruct.EditPlate.Track(i_track).Defects Is Nothing Then 'If Info of that track = Nothing (null) then
                        Continue For
                    End If
                    iInner = SinglePlateStruct.EditPlate.Track(i_track).Defects.Length - 1
                Catch
                    ' A failed lookup stops the track pass, so tracks after it in the chosen order
                    ' are not visited.
                    Exit For
                End Try
                For t = iInner To 0 Step -1
                    If SinglePlateStruct.EditPlate.Track(i_track).Defects(t).Rect.Left >= Area.Left AndAlso SinglePlateStruct.EditPlate.Track(i_track).Defects(t).Rect.Right <= Area.Right AndAlso SinglePlateStruct.EditPlate.Track(i_track).Defects(t).Rect.Top >= Area.Top AndAlso SinglePlateStruct.EditPlate.Track(i_track).Defects(t).Rect.Bottom <= Area.Bottom Then
                        Try
                            Select Case AdjustmentType
                                Case OperationInSelectedArea.Delete
                                    ' The data is read from TankData with the same t used for the
                                    ' rectangle, so the two arrays must line up entry for entry.
                                    Dim oldLoss As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(i_track).DefectArr(t).Loss
                                    AddStats(True, oldLoss, Row, Plate, i_track, False)
                                    TankData.Tank.Row(Row).Plates(Plate).Track(i_track).DefectArr(t).Loss = Nothing
                                    TankData.Tank.Row(Row).Plates(Plate).Track(i_track).DefectArr(t).Channel = Nothing
                                    TankData.Tank.Row(Row).Plates(Plate).Track(i_track).DefectArr(t).Distance = Nothing
                                Case OperationInSelectedArea.ChangeTopBottom
                                    TankData.Tank.Row(Row).Plates(Plate).Track(i_track).DefectArr(t).TopOrBottom = Common.CommonAtt.SurfaceOriginApplyVal
                                Case Else
                            End Select
                        Catch

                        End Try
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Removes the single defect named by EditData.EditDataTemp when Common.CommonAtt.DeleteDefect
    ''' is set. Row and Plate are one-based and reduced by one; transverse defects are found through
    ''' TrackLoop and track defects through Track - 1, and both use DefectLoop. The entry is zeroed
    ''' in place, its display rectangle is emptied, and its old loss is taken out of the statistics.
    ''' The outer Try drops any failure silently.
    ''' </summary>
    Public Sub DeleteEditDefect(ByVal xIn As Integer, ByVal yIn As Integer, ByVal Loss As Integer, ByVal type As String)
        Dim OldLoss As Integer
        Try
            Dim ED As New EditData
            If EditData.EditDataTemp.IsTransverse = True Then
                If Common.CommonAtt.DeleteDefect = True Then
                    ' The loop runs exactly once, for i = DefectLoop. If the lookup below throws
                    ' before OldLoss is read, OldLoss stays 0 and the later AddStats call lowers
                    ' the under-10 band instead.
                    For i = EditData.EditDataTemp.DefectLoop To EditData.EditDataTemp.DefectLoop
                        Try
                            TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Transverse(EditData.EditDataTemp.TrackLoop).DefectArr(i).Channel = Nothing
                            OldLoss = TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Transverse(EditData.EditDataTemp.TrackLoop).DefectArr(i).Loss
                            TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Transverse(EditData.EditDataTemp.TrackLoop).DefectArr(i).Loss = Nothing
                            TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Transverse(EditData.EditDataTemp.TrackLoop).DefectArr(i).Distance = Nothing
                            TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Transverse(EditData.EditDataTemp.TrackLoop).DefectArr(i).Type = ""
                            ' The display rectangle is cleared in its own Try, so a missing
                            ' EditPlate entry does not undo or stop the data changes already made.
                            Try
                                SinglePlateStruct.EditPlate.Trans(EditData.EditDataTemp.TrackLoop).Defects(i).Rect.Width = 0
                                SinglePlateStruct.EditPlate.Trans(EditData.EditDataTemp.TrackLoop).Defects(i).Rect.X = 0
                                SinglePlateStruct.EditPlate.Trans(EditData.EditDataTemp.TrackLoop).Defects(i).Rect.Y = 0
                                SinglePlateStruct.EditPlate.Trans(EditData.EditDataTemp.TrackLoop).Defects(i).Rect.Height = 0
                                SinglePlateStruct.EditPlate.Trans(EditData.EditDataTemp.TrackLoop).Defects(i).Loss = Nothing
                                SinglePlateStruct.EditPlate.Trans(EditData.EditDataTemp.TrackLoop).Defects(i).Channel = Nothing
                                SinglePlateStruct.EditPlate.Trans(EditData.EditDataTemp.TrackLoop).Defects(i).Rect = Nothing
                            Catch ex As Exception
                            End Try
                        Catch ex As Exception
                        End Try
                    Next i
                    'Changes the statistics
                    AddStats(True, OldLoss, EditData.EditDataTemp.Row, EditData.EditDataTemp.Plate, EditData.EditDataTemp.Track, EditData.EditDataTemp.IsTransverse)
                End If
            Else
                ' In the track branch the display entry is zeroed first with no local Try; if that
                ' lookup throws, the outer Catch ends the method before TankData or the statistics
                ' change.
                If Common.CommonAtt.DeleteDefect = True Then
                    Dim tempPlate As New SinglePlateStruct
                    'Changes the data in EditData
                    SinglePlateStruct.EditPlate.Track(EditData.EditDataTemp.Track - 1).Defects(EditData.EditDataTemp.DefectLoop).Rect.Width = 0
                    SinglePlateStruct.EditPlate.Track(EditData.EditDataTemp.Track - 1).Defects(EditData.EditDataTemp.DefectLoop).Rect.X = 0
                    SinglePlateStruct.EditPlate.Track(EditData.EditDataTemp.Track - 1).Defects(EditData.EditDataTemp.DefectLoop).Rect.Y = 0
                    SinglePlateStruct.EditPlate.Track(EditData.EditDataTemp.Track - 1).Defects(EditData.EditDataTemp.DefectLoop).Rect.Height = 0
                    SinglePlateStruct.EditPlate.Track(EditData.EditDataTemp.Track - 1).Defects(EditData.EditDataTemp.DefectLoop).Loss = Nothing
                    SinglePlateStruct.EditPlate.Track(EditData.EditDataTemp.Track - 1).Defects(EditData.EditDataTemp.DefectLoop).Channel = Nothing
                    'Sets all the specific data in the tank data structure to nothing using indexes from EditData Temp
                    TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Track(EditData.EditDataTemp.Track - 1).DefectArr(EditData.EditDataTemp.DefectLoop).Channel = Nothing
                    ' OldLoss has to be read before the next line zeroes it, so that the
                    ' statistics are lowered for the stored loss and not for 0.
                    OldLoss = TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Track(EditData.EditDataTemp.Track - 1).DefectArr(EditData.EditDataTemp.DefectLoop).Loss
                    TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Track(EditData.EditDataTemp.Track - 1).DefectArr(EditData.EditDataTemp.DefectLoop).Loss = Nothing
                    TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Track(EditData.EditDataTemp.Track - 1).DefectArr(EditData.EditDataTemp.DefectLoop).Distance = Nothing
                    TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Track(EditData.EditDataTemp.Track - 1).DefectArr(EditData.EditDataTemp.DefectLoop).Type = 0
                    'Fixes the statistics
                    AddStats(True, OldLoss, EditData.EditDataTemp.Row, EditData.EditDataTemp.Plate, EditData.EditDataTemp.Track, EditData.EditDataTemp.IsTransverse)
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Writes a new Loss, Type and surface setting into the selected defect and moves its count
    ''' from the old loss band to the new one. The defect is found by Row - 1, Plate - 1, Track - 1
    ''' and DefectLoop from EditDataTemp. If Common.CommonAtt.DeleteDefect is also set, the entry is
    ''' then zeroed and the new band lowered again, so the net effect is that the old band loses
    ''' one. Example: 45 → 62 with DeleteDefect lowers S4050, then raises and lowers S6070.
    ''' </summary>
    Public Sub ApplyEditDefect(ByVal xIn As Integer, ByVal yIn As Integer, ByVal Loss As Integer, ByVal type As String, ByVal SurfaceOrigin As SurfaceSetting.SurfaceDataSetting)
        Dim OldLosss As Integer
        Dim NewLoss As Integer
        Dim Stat As Integer
        Try
            Dim ED As New EditData
            If EditData.EditDataTemp.IsTransverse = True Then
                OldLosss = TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Transverse(EditData.EditDataTemp.Track - 1).DefectArr(EditData.EditDataTemp.DefectLoop).Loss
                ' ModifyStats runs before the write below, while OldLosss still holds the stored
                ' value.
                NewLoss = Loss
                'For Statistics
                ModifyStats(EditData.EditDataTemp.Row - 1, EditData.EditDataTemp.Plate - 1, EditData.EditDataTemp.Track - 1, OldLosss, NewLoss, True)
                'End
                TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Transverse(EditData.EditDataTemp.Track - 1).DefectArr(EditData.EditDataTemp.DefectLoop).Loss = Loss
                TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Transverse(EditData.EditDataTemp.Track - 1).DefectArr(EditData.EditDataTemp.DefectLoop).Type = type
                ' The surface setting is stored as the Integer value of its enum.
                TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Transverse(EditData.EditDataTemp.Track - 1).DefectArr(EditData.EditDataTemp.DefectLoop).TopOrBottom = CInt(SurfaceOrigin)
                If Common.CommonAtt.DeleteDefect = True Then
                    TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Transverse(EditData.EditDataTemp.Track - 1).DefectArr(EditData.EditDataTemp.DefectLoop).Channel = Nothing
                    TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Transverse(EditData.EditDataTemp.Track - 1).DefectArr(EditData.EditDataTemp.DefectLoop).Loss = Nothing
                    TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Transverse(EditData.EditDataTemp.Track - 1).DefectArr(EditData.EditDataTemp.DefectLoop).Distance = Nothing
                    TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Transverse(EditData.EditDataTemp.Track - 1).DefectArr(EditData.EditDataTemp.DefectLoop).Type = 0
                    ' Takes back the increment that ModifyStats made for NewLoss, since the defect
                    ' has just been zeroed.
                    AddStats(True, NewLoss, EditData.EditDataTemp.Row, EditData.EditDataTemp.Plate, EditData.EditDataTemp.Track, True)
                    Dim tempPlate As New SinglePlateStruct
                    ' Only the Rect of the display entry is reset here, whereas the track branch
                    ' below zeroes the rectangle's size and position, Loss and Channel one by one.
                    SinglePlateStruct.EditPlate.Trans(EditData.EditDataTemp.Track - 1).Defects(EditData.EditDataTemp.DefectLoop).Rect = Nothing

                End If
            Else
                OldLosss = TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Track(EditData.EditDataTemp.Track - 1).DefectArr(EditData.EditDataTemp.DefectLoop).Loss
                NewLoss = Loss
                'For Statistics
                ModifyStats(EditData.EditDataTemp.Row - 1, EditData.EditDataTemp.Plate - 1, EditData.EditDataTemp.Track - 1, OldLosss, NewLoss, False)
                'End
                TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Track(EditData.EditDataTemp.Track - 1).DefectArr(EditData.EditDataTemp.DefectLoop).Loss = Loss
                TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Track(EditData.EditDataTemp.Track - 1).DefectArr(EditData.EditDataTemp.DefectLoop).Type = type
                TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Track(EditData.EditDataTemp.Track - 1).DefectArr(EditData.EditDataTemp.DefectLoop).TopOrBottom = CInt(SurfaceOrigin)
                If Common.CommonAtt.DeleteDefect = True Then
                    Dim tempPlate As New SinglePlateStruct
                    'Changes the data in EditData
                    SinglePlateStruct.EditPlate.Track(EditData.EditDataTemp.Track - 1).Defects(EditData.EditDataTemp.DefectLoop).Rect.Width = 0
                    SinglePlateStruct.EditPlate.Track(EditData.EditDataTemp.Track - 1).Defects(EditData.EditDataTemp.DefectLoop).Rect.X = 0
                    SinglePlateStruct.EditPlate.Track(EditData.EditDataTemp.Track - 1).Defects(EditData.EditDataTemp.DefectLoop).Rect.Y = 0
                    SinglePlateStruct.EditPlate.Track(EditData.EditDataTemp.Track - 1).Defects(EditData.EditDataTemp.DefectLoop).Rect.Height = 0
                    SinglePlateStruct.EditPlate.Track(EditData.EditDataTemp.Track - 1).Defects(EditData.EditDataTemp.DefectLoop).Loss = Nothing
                    SinglePlateStruct.EditPlate.Track(EditData.EditDataTemp.Track - 1).Defects(EditData.EditDataTemp.DefectLoop).Channel = Nothing
                    'Sets all the specific data in the tank data structure to nothing using indexes from EditData Temp
                    TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Track(EditData.EditDataTemp.Track - 1).DefectArr(EditData.EditDataTemp.DefectLoop).Channel = Nothing
                    TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Track(EditData.EditDataTemp.Track - 1).DefectArr(EditData.EditDataTemp.DefectLoop).Loss = Nothing
                    TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Track(EditData.EditDataTemp.Track - 1).DefectArr(EditData.EditDataTemp.DefectLoop).Distance = Nothing
                    TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Track(EditData.EditDataTemp.Track - 1).DefectArr(EditData.EditDataTemp.DefectLoop).Type = 0
                    ' Same take-back as in the transverse branch: the new band loses the count
                    ' that ModifyStats gave it.
                    AddStats(True, NewLoss, EditData.EditDataTemp.Row, EditData.EditDataTemp.Plate, EditData.EditDataTemp.Track, False)
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Appends a defect to the selected track or transverse, built from EditDataTemp's Channel and
    ''' Distance and the given Loss, Type and surface. The one-based Row, Plate and Track are each
    ''' reduced by one. The band for the loss is raised first, before the array grows. There is no
    ''' Try around the growth, so an invalid index raises to the caller after the counter has
    ''' already gone up.
    ''' </summary>
    Public Sub ApplyNewDefect(ByVal xIn As Integer, ByVal yIn As Integer, ByVal Loss As Integer, ByVal type As String, ByVal SurfaceOrigin As SurfaceSetting.SurfaceDataSetting)
        Dim Stat As Integer 'Temp for the number of infomations in the track.
        Dim NewLoss As Integer 'temp for new loss
        Dim ED As New EditData
        If EditData.EditDataTemp.IsTransverse = True Then
            NewLoss = Loss
            AddStats(False, NewLoss, EditData.EditDataTemp.Row, EditData.EditDataTemp.Plate, EditData.EditDataTemp.Track, True)
            Try
                ' Stat is the new element count: an array of 3 gives Stat 4, and ReDim Preserve to
                ' upper bound 3 adds one slot at index 3 for the new defect.
                Stat = TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Transverse(EditData.EditDataTemp.Track - 1).DefectArr.Length + 1 'finds the number of info in the struct
            Catch ex As Exception
                ' When DefectArr is Nothing, Length throws, so a one-slot array is made first.
                ' Stat then becomes 2, and the new defect lands at index 1, with index 0 left at
                ' its default, all-zero value.
                ReDim TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Transverse(EditData.EditDataTemp.Track - 1).DefectArr(0)
                Stat = TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Transverse(EditData.EditDataTemp.Track - 1).DefectArr.Length + 1
            End Try
            ' ReDim Preserve keeps the existing entries and adds the slot at index Stat - 1.
            ReDim Preserve TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Transverse(EditData.EditDataTemp.Track - 1).DefectArr(Stat - 1)

            TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Transverse(EditData.EditDataTemp.Track - 1).DefectArr(Stat - 1).Channel = EditData.EditDataTemp.Channel
            TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Transverse(EditData.EditDataTemp.Track - 1).DefectArr(Stat - 1).Loss = Loss
            TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Transverse(EditData.EditDataTemp.Track - 1).DefectArr(Stat - 1).Distance = EditData.EditDataTemp.Distance
            TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Transverse(EditData.EditDataTemp.Track - 1).DefectArr(Stat - 1).Type = type
            TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Transverse(EditData.EditDataTemp.Track - 1).DefectArr(Stat - 1).TopOrBottom = CInt(SurfaceOrigin)
        Else
            NewLoss = Loss
            ' Same order as the transverse branch: the counter rises before the track array is
            ' read or grown.
            AddStats(False, NewLoss, EditData.EditDataTemp.Row, EditData.EditDataTemp.Plate, EditData.EditDataTemp.Track, False)
            Try

                Stat = TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Track(EditData.EditDataTemp.Track - 1).DefectArr.Length + 1 'finds the number of info in the struct
            Catch ex As Exception
                ' Same fallback as for transverse: a one-slot array, then the new defect at index
                ' 1.
                ReDim TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Track(EditData.EditDataTemp.Track - 1).DefectArr(0)
                Stat = TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Track(EditData.EditDataTemp.Track - 1).DefectArr.Length + 1
            End Try
            ReDim Preserve TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Track(EditData.EditDataTemp.Track - 1).DefectArr(Stat - 1)
            TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Track(EditData.EditDataTemp.Track - 1).DefectArr(Stat - 1).Channel = EditData.EditDataTemp.Channel
            TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Track(EditData.EditDataTemp.Track - 1).DefectArr(Stat - 1).Loss = Loss
            TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Track(EditData.EditDataTemp.Track - 1).DefectArr(Stat - 1).Distance = EditData.EditDataTemp.Distance
            TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Track(EditData.EditDataTemp.Track - 1).DefectArr(Stat - 1).Type = type
            TankData.Tank.Row(EditData.EditDataTemp.Row - 1).Plates(EditData.EditDataTemp.Plate - 1).Track(EditData.EditDataTemp.Track - 1).DefectArr(Stat - 1).TopOrBottom = CInt(SurfaceOrigin)

        End If
    End Sub

    ''' <summary>
    ''' Appends a defect to track EditDataTemp.TrackLoop of annular ring
    ''' Common.CommonAtt.AnnularIndex. It grows that ring's track array if the array is missing or
    ''' too short. The counter for the loss is raised only after every field is written, and the
    ''' whole method sits in a Try, so a failure before the last line leaves the statistics
    ''' unchanged.
    ''' </summary>
    Public Sub ApplyNewANNULARDefect(ByVal xIn As Integer, ByVal yIn As Integer, ByVal Loss As Integer, ByVal type As String, ByVal SurfaceOrigin As SurfaceSetting.SurfaceDataSetting)

        Try
            Dim ED As New EditData
            Dim NewLoss As Integer = Loss
            Dim Stat As Integer

            Try

                Stat = TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).Annular_track(EditData.EditDataTemp.TrackLoop).DefectArr.Length + 1 'finds the number of info in the struct
            Catch ex As Exception
                ' ReDim Preserve to upper bound TrackLoop makes TrackLoop a valid index while
                ' keeping the existing tracks; this step is skipped when the track already exists
                ' and only its DefectArr is missing.
                If TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).Annular_track Is Nothing OrElse TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).Annular_track.Length <= EditData.EditDataTemp.TrackLoop Then
                    ReDim Preserve TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).Annular_track(EditData.EditDataTemp.TrackLoop)
                End If

                ' DefectArr and NotsArr start with one default slot each, so Stat becomes 2 and
                ' the new defect goes to index 1.
                ReDim TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).Annular_track(EditData.EditDataTemp.TrackLoop).DefectArr(0)
                ReDim TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).Annular_track(EditData.EditDataTemp.TrackLoop).NotsArr(0)
                Stat = TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).Annular_track(EditData.EditDataTemp.TrackLoop).DefectArr.Length + 1
            End Try
            ' Growing to upper bound Stat - 1 keeps every existing entry and opens the slot the
            ' fields below are written into.
            ReDim Preserve TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).Annular_track(EditData.EditDataTemp.TrackLoop).DefectArr(Stat - 1)
            TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).Annular_track(EditData.EditDataTemp.TrackLoop).DefectArr(Stat - 1).Channel = EditData.EditDataTemp.Channel
            TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).Annular_track(EditData.EditDataTemp.TrackLoop).DefectArr(Stat - 1).Loss = Loss
            TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).Annular_track(EditData.EditDataTemp.TrackLoop).DefectArr(Stat - 1).Distance = EditData.EditDataTemp.Distance
            TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).Annular_track(EditData.EditDataTemp.TrackLoop).DefectArr(Stat - 1).Type = type
            TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).Annular_track(EditData.EditDataTemp.TrackLoop).DefectArr(Stat - 1).TopOrBottom = CInt(SurfaceOrigin)
            ' The statistics change last, after the new entry is fully written.
            AddStats(False, NewLoss, EditData.EditDataTemp.Row, EditData.EditDataTemp.Plate, EditData.EditDataTemp.Track, False)
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Changes the loss, type and surface of the selected annular defect, found by AnnularIndex,
    ''' TrackLoop and DefectLoop. The old loss is read first and its band lowered, then the new
    ''' loss's band raised, and only then are the fields written. Example: 8 → 15 lowers S010 and
    ''' raises S1020. An unchanged loss lowers and raises the same counter, leaving it as it was
    ''' unless it was 0 before, in which case it ends at 1.
    ''' </summary>
    Public Sub ApplyEditANNULARDefect(ByVal xIn As Integer, ByVal yIn As Integer, ByVal Loss As Integer, ByVal type As String, ByVal SurfaceOrigin As SurfaceSetting.SurfaceDataSetting)
        Try
            Dim ED As New EditData
            ' If the selection indexes are out of range, this read throws and the method ends
            ' before any counter or field changes.
            Dim OldLosss As Integer = TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).Annular_track(EditData.EditDataTemp.TrackLoop).DefectArr(EditData.EditDataTemp.DefectLoop).Loss
            Dim NewLoss As Integer = Loss
            AddStats(True, OldLosss, EditData.EditDataTemp.Row, EditData.EditDataTemp.Plate, EditData.EditDataTemp.Track, False)
            AddStats(False, NewLoss, EditData.EditDataTemp.Row, EditData.EditDataTemp.Plate, EditData.EditDataTemp.Track, False)
            TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).Annular_track(EditData.EditDataTemp.TrackLoop).DefectArr(EditData.EditDataTemp.DefectLoop).Loss = Loss
            TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).Annular_track(EditData.EditDataTemp.TrackLoop).DefectArr(EditData.EditDataTemp.DefectLoop).Type = type
            TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).Annular_track(EditData.EditDataTemp.TrackLoop).DefectArr(EditData.EditDataTemp.DefectLoop).TopOrBottom = CInt(SurfaceOrigin)
        Catch ex As Exception
        End Try
    End Sub

End Class
