' Turns one VS scan's track table (TrackData) into a transverse record on a tank plate, covering
' its position, scan direction, length, notches and defects. Header rows give DistanceX and
' DistanceY. From row 16 on, the rows are walked in series, each as long as GetDeepDefectLength
' returns. For each series, a gap of more than 15 before the next series becomes a notch. Each of
' 16 channels is reduced by Single_defect_check to one value, and that value becomes a defect and
' goes to Stats once it reaches importThreshold. TrackData must be loaded first; it is read, and
' TrackData(2)(2) is overwritten.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports Newtonsoft.Json
Imports System.Math
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class GetNewData

    '        tracks(0) == Channel number vdu=1 upvss=2, etc
    '        tracks(1) == trigger number (time) / position in pulses if vdu
    '        tracks(2) = WT 1 or WT 2 reading, e.g. reading at trigger 20
    '        reading across 4 electronic channels, not 16

    Private Sub FillTransverseTracks(ByVal RowNo As Integer, ByVal Plate As Integer, ByVal TransNo As Integer, ByVal FromDatum As Boolean, ByVal TDcountReturn As Integer)
        'note that the steps in the arc length are irregular in VS areas

        'fills defect array for each individual track of vs.data
        MachineName = "VS"

        'store all defects
        Dim i As Integer
        Dim a As Integer
        Dim y As Integer
        Dim DefectCounter As Integer
        Dim DefTrackNumber As Integer

        Dim DefectArc As Integer
        Dim xx1 As Integer
        Dim xx2 As Integer
        Dim iCount As Integer
        Dim DefStart As Integer
        Dim DefEnds As Integer

        Dim DefDepth As Integer
        Dim _Defect_Perimeter_Loop_Pointer As Integer


        ReDim Preserve TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).DefectArr(0)

        DefectArc = GetTrackDataValue(2, 2)

        ' Data rows start at index 16. The rows before it hold header values, such as the
        ' distances read from rows 1 and 2.
        DefTrackNumber = 16

        DefectArc = GetTrackDataValue(16, 0)
        ' Each call rebuilds the defect, notch, vacuum and patch-plate arrays from scratch, so
        ' anything from an earlier fill of this transverse or plate is discarded.
        ReDim TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).DefectArr(0)
        ReDim TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).NotsArr(0)
        ReDim TankData.Tank.Row(RowNo).Plates(Plate).Vacuum(0)
        ReDim TankData.Tank.Row(RowNo).Plates(Plate).PatchPlate(0)

        '********for notches***********
        TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).NotsArr(0).Start = 0
        ' Notch 0 is a zero-width placeholder, so notches found in the loop land at index 1 and
        ' up. ID takes iCount, which is still 0 here.
        TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).NotsArr(0).Ends = 0
        TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).NotsArr(0).TrackNumber = TransNo + 1
        TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).NotsArr(0).ID = iCount

        TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).IsVirtual = False

        TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).DistanceX = GetTrackDataValue(1, 2)

        'checks for the first transverse starting at 0 and altered the arc length accordingly.
        If TrackData(1)(2) = 0 Then TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).DistanceX = GetTrackDataValue(1, 2) + Common.CommonAtt.SideOffset

        ' Clamps a transverse near the far edge. For example, with PlateLength 2000 and SideOffset
        ' 50, a raw distance of 1750 gives 1750+250+50 = 2050 ≥ 2000, so DistanceX becomes 1700.
        If CDbl(TrackData(1)(2)) + 250 + Common.CommonAtt.SideOffset >= TankData.Tank.Row(RowNo).Plates(Plate).PlateLength Then
            'Created this statement to stop the last transverse from exceeding the length of the plate.
            TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).DistanceX = TankData.Tank.Row(RowNo).Plates(Plate).PlateLength - 250 - Common.CommonAtt.SideOffset
        End If

        'Adjusting the outer transverses on TL or TR
        If TankData.Tank.Row(RowNo).Plates(Plate).TankDatum = "TL" Then
            ' On a TL or TR datum, a transverse sitting exactly at 250 is moved to SideOffset.
            If TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).DistanceX = 250 Then TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).DistanceX = Common.CommonAtt.SideOffset
        End If
        If TankData.Tank.Row(RowNo).Plates(Plate).TankDatum = "TR" Then
            If TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).DistanceX = 250 Then TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).DistanceX = Common.CommonAtt.SideOffset
        End If

        ' Stores the smaller of the first data row's position and the last row's position in
        ' TrackData(2)(2), which the next line reads back as DistanceY. For example, positions 40
        ' and 900 give 40, and a reversed scan with 900 and 40 also gives 40.
        If CInt(GetTrackDataValue(16, 0)) <= CInt(GetTrackDataValue(TrackData.Length - 1, 0)) Then
            TrackData(2)(2) = GetTrackDataValue(16, 0)
        Else
            TrackData(2)(2) = GetTrackDataValue(TrackData.Length - 1, 0)
        End If

        TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).DistanceY = GetTrackDataValue(2, 2)

        If FromDatum = True Then
            TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).ScanDirection = "SAME"
        Else
            TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).ScanDirection = "OPPOSITE"
        End If


        Dim TrackDataLength As Integer = TrackData.Length

        ' DefectArr holds indices 0 to no_defects_in_plate_temp. DefectCounter fills it from 0
        ' upward across every series and channel of this transverse, never resetting per series.
        ReDim TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).DefectArr(Common.CommonAtt.no_defects_in_plate_temp)

        Dim _Defect_Sum_Of_This_Series As Integer = 0
        Dim _Highest_Defect_Value_In_Series As Integer = 0
        Dim _Average_Value_Of_Series As Integer = 0
        Dim _Average_No_Of_Values_In_Series As Integer = 0
        Dim int_first_value_of_series As Integer = 0
        Dim PerimeterLoop As Integer = 0
        Dim fifteen_mm_defects_removed As Integer = 0
        Dim Multiplier As Single

        ' Progress comes from DefTrackNumber, not from i. i is realigned at the bottom, and the
        ' real exit is the Exit For below.
        For i = 16 To TrackDataLength

            ' Rows DefTrackNumber to DefTrackNumber+DefDepth−1 form the current series, and
            ' DefectArc holds the position of its first row.
            DefDepth = GetDeepDefectLength(DefTrackNumber, DefectArc)

            If DefDepth + DefTrackNumber < TrackData.Length Then

                ' A notch is kept only when the next series starts more than 15 past the last row
                ' of this one. For example, when scanning from the datum, positions 100 then 130
                ' give DefStart 115 < 130, so a notch is stored, while 100 then 110 give no notch.
                ' A reversed scan swaps the two roles.
                If FromDatum = True Then
                    DefStart = TrackData(DefDepth + DefTrackNumber - 1)(0) + 15
                    DefEnds = CInt(TrackData(DefDepth + DefTrackNumber)(0))
                Else
                    DefEnds = CInt(TrackData(DefDepth + DefTrackNumber - 1)(0))
                    DefStart = TrackData(DefDepth + DefTrackNumber)(0) + 15
                End If

                If DefStart < DefEnds Then
                    Try
                        ' NotsArr.Length is the index of the new slot once ReDim Preserve grows
                        ' the array by one. The Catch path rebuilds the array when the length
                        ' can't be read.
                        iCount = TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).NotsArr.Length
                    Catch ex As Exception
                        ReDim TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).NotsArr(0)
                        iCount = 0
                    End Try

                    ReDim Preserve TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).NotsArr(iCount)
                    xx1 = Convert.ToInt32(TrackData(DefDepth + DefTrackNumber)(0))
                    xx2 = Convert.ToInt32(TrackData(DefDepth + DefTrackNumber - 1)(0))

                    ' Ordering the two positions keeps Start ≤ Ends whichever way the scan ran.
                    If xx1 < xx2 Then
                        TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).NotsArr(iCount).Start = xx1
                        TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).NotsArr(iCount).Ends = xx2
                    Else
                        TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).NotsArr(iCount).Start = xx2
                        TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).NotsArr(iCount).Ends = xx1
                    End If

                    TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).NotsArr(iCount).TrackNumber = TransNo + 1
                    TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).NotsArr(iCount).ID = 0
                End If
            End If

            Dim DefTransArr = 0
            ' a runs from 3 to 18 through the GoTo loop below, once per channel, and is stored as
            ' channel a−2 (1 to 16).
            a = 3


START_DEF:
            'reset values
            _Defect_Sum_Of_This_Series = 0
            _Highest_Defect_Value_In_Series = 0
            _Defect_Perimeter_Loop_Pointer = 0
            y = 0
            PerimeterLoop = 0

            If Common.CommonAtt.FilterOn = True Then
                'Defect filtering
                int_first_value_of_series = DefDepth
                _Average_Value_Of_Series = 0
                _Average_No_Of_Values_In_Series = 0
                fifteen_mm_defects_removed = 0

                ' PerimeterLoop counts 0, 1, 2… as the offset of each row within the series,
                ' alongside the absolute row pointer.
                For _Defect_Perimeter_Loop_Pointer = DefTrackNumber To DefDepth + DefTrackNumber - 1
                    _Highest_Defect_Value_In_Series = Single_defect_check(int_first_value_of_series, PerimeterLoop, _Defect_Perimeter_Loop_Pointer, a, fifteen_mm_defects_removed)
                    If _Highest_Defect_Value_In_Series >= Common.CommonAtt.importThreshold Then
                        _Average_Value_Of_Series += _Highest_Defect_Value_In_Series
                        _Average_No_Of_Values_In_Series += 1
                    End If
                    y += 1
                    PerimeterLoop += 1
                Next

                'something has gone wrong in the filter code or the get arc length bit
                If fifteen_mm_defects_removed > 0 And _Average_Value_Of_Series > 0 Then Common.CommonAtt.fifteen_mm_of_defect_to_remove_count += 1
                fifteen_mm_defects_removed = 0


                If _Average_No_Of_Values_In_Series > 0 Then

                    'uses the average of the series

                    If _Average_No_Of_Values_In_Series >= 4 Then
                        ' Case order matters here. A count of 6 matches "4 To 6" first and gets
                        ' 1.2, counts of 7 and 8 get 1.15, and 9 or more get 1.1.
                        Select Case _Average_No_Of_Values_In_Series
                            Case 4 To 6
                                Multiplier = 1.2
                            Case 6 To 8
                                Multiplier = 1.15
                            Case Is > 8
                                Multiplier = 1.1
                        End Select

                        ' The average of the readings that reached the threshold is scaled up. For
                        ' example, five values summing to 220 average 44, and 44 × 1.2 = 52.8,
                        ' which is stored as the Integer 53.
                        _Defect_Sum_Of_This_Series = _Average_Value_Of_Series / _Average_No_Of_Values_In_Series * Multiplier

                    Else

                        ' Fewer than four readings at threshold gives 0, so such a channel never
                        ' becomes a defect when the filter is on.
                        _Defect_Sum_Of_This_Series = 0

                    End If

                End If

                y = 0
                _Average_No_Of_Values_In_Series = 0

            Else

                fifteen_mm_defects_removed = 0
                int_first_value_of_series = DefDepth
                ' Without the filter, the channel's result is simply the largest value
                ' Single_defect_check returns over the rows of the series.
                For _Defect_Perimeter_Loop_Pointer = DefTrackNumber To DefDepth + DefTrackNumber - 1

                    _Highest_Defect_Value_In_Series = Single_defect_check(int_first_value_of_series, PerimeterLoop, _Defect_Perimeter_Loop_Pointer, a, fifteen_mm_defects_removed)

                    y += 1 'for threshold check!
                    If _Highest_Defect_Value_In_Series > _Defect_Sum_Of_This_Series Then _Defect_Sum_Of_This_Series = _Highest_Defect_Value_In_Series
                    PerimeterLoop += 1
                Next

                'something has gone wrong in the filter code or the get arc length bit
                If fifteen_mm_defects_removed > 0 And _Defect_Sum_Of_This_Series > 0 Then Common.CommonAtt.fifteen_mm_of_defect_to_remove_count += 1

                fifteen_mm_defects_removed = 0

            End If


            ' Each channel is tested on its own, so one series can add up to 16 defects, one per
            ' channel.
            If _Defect_Sum_Of_This_Series >= Common.CommonAtt.importThreshold Then

                DefectCounter += 1

                Try
                    iCount = TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).NotsArr.Length
                Catch ex As Exception
                    iCount = 0
                End Try

                y = 0
                TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).DefectArr(DefectCounter - 1).Loss = _Defect_Sum_Of_This_Series
                ' DefTransArr is always 0 here, so Distance is the position of the series' first
                ' row.
                TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).DefectArr(DefectCounter - 1).Distance = DefectArc + DefTransArr
                TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).DefectArr(DefectCounter - 1).Channel = a - 2
                TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).DefectArr(DefectCounter - 1).Type = MachineName

                Call Stats(_Defect_Sum_Of_This_Series, RowNo, Plate, TransNo, False)

            End If

            ' After channel 18, a becomes 19 and control falls through to advance to the next
            ' series.
            a = a + 1

            'Only want the top defect
            If a <= 18 Then GoTo START_DEF

            ' This moves on to the next series, or one row on when no series starts at this row (a
            ' distance that is not a whole number). DefectArc becomes the position of its first row.
            DefTrackNumber = DefTrackNumber + Math.Max(DefDepth, 1)


            ' Stops before reading past the table when the last series ends on the final row.
            If DefTrackNumber >= TrackData.Length Then Exit For
            DefectArc = CInt(TrackData(DefTrackNumber)(0))
            ' Setting i one below means the Next increment leaves i equal to DefTrackNumber.
            i = DefTrackNumber - 1

        Next

        ' Length is the larger of the last row reached and row 16's position, which covers both
        ' scan directions. For example, a reversed scan with row 16 at 900 and the last row at 40
        ' gives 900.
        If Convert.ToInt32(TrackData(DefTrackNumber - 1)(0)) > Convert.ToInt32(TrackData(16)(0)) Then
            TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).Length = Convert.ToInt32(TrackData(DefTrackNumber - 1)(0))
        Else
            TankData.Tank.Row(RowNo).Plates(Plate).Transverse(TransNo).Length = Convert.ToInt32(TrackData(16)(0))
        End If

    End Sub


End Class
