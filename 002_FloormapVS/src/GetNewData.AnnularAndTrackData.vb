' Reads one annular plate at a time out of the parsed text held in the shared Words and appending
' arrays and stores it in TankData.Annular_tracks.Annular. FillAnnularData3D and FillAnnularData
' read the plate header from fixed Words rows, size the plate's track array from NoOfTracks, and
' then fetch each track in turn. GetTrackData3D or GetTrackData finds that track's block of lines,
' splits it into the shared TrackData rows and counts readings at or above
' CommonAtt.importThreshold. FillAnnularTracks3D or FillAnnularTracks then turns those rows into
' track data. Tracks must be read in order, because each search starts at EndOfPreviousTrack,
' which the previous track's read sets. Stats adds a defect's loss to a banded tally.
Imports MilaBex
Imports FloormapVS.Common
Imports System.Math

Partial Public Class GetNewData


#Region "3D data"

    ''' <summary>
    ''' Rereads the header on every call and keeps any tracks already stored. Errors in the header
    ''' or in a single track are swallowed, so whatever was read before the failure stays in place.
    ''' </summary>
    Private Sub FillAnnularData3D(Plate As Integer, SinglePlateOnly As Integer, additional As Boolean, surface As Common.SurfaceType)
        MachineName = "3D"

        Dim XConvert As Number_Conversion
        Dim Tracks As Integer
        Dim TrackLength As Integer

        ' When Annular is still Nothing, reading Length throws, and the Catch creates the array
        ' instead. Growing to Plate + 1 leaves one spare element beyond the plate being filled.
        Try
            If TankData.Annular_tracks.Annular.Length - 1 < Plate Then
                ReDim Preserve TankData.Annular_tracks.Annular(Plate + 1)
            End If
        Catch ex As Exception
            ReDim Preserve TankData.Annular_tracks.Annular(Plate + 1)
        End Try

        XConvert = New Number_Conversion

        Try

            ' Each header value is the second word of its Words row: rows 1 to 7 give length,
            ' width, radius, height, theta, start corner and track count. If any read throws, the
            ' later fields keep their earlier values.
            TankData.Annular_tracks.Annular(Plate).Annular_number = GetRow()
            TankData.Annular_tracks.Annular(Plate).platelength = XConvert.ConvertDecimalSeparator_Integer(Words(1)(1))
            TankData.Annular_tracks.Annular(Plate).plateWidth = XConvert.ConvertDecimalSeparator_Integer(Words(2)(1))
            TankData.Annular_tracks.Annular(Plate).Radius = XConvert.ConvertDecimalSeparator_Integer(Words(3)(1))
            TankData.Annular_tracks.Annular(Plate).Height = XConvert.ConvertDecimalSeparator_Integer(Words(4)(1))
            TankData.Annular_tracks.Annular(Plate).Theta = XConvert.ConvertDecimalSeparator_Double(Words(5)(1))
            TankData.Annular_tracks.Annular(Plate).StartCorner = Words(6)(1)
            TankData.Annular_tracks.Annular(Plate).NoOfTracks = Words(7)(1)

            ' The width is the third word of row 24. The offset (fifth word) is read only when the
            ' width is not 300 and the row has a fifth word; otherwise it is zero. With fewer than
            ' three words in the row, both are zero.
            If Words(24).Count > 2 Then
                TankData.Annular_tracks.Annular(Plate).FloormapDataWidth = Words(24)(2)
                If Not TankData.Annular_tracks.Annular(Plate).FloormapDataWidth = 300 AndAlso Words(24).Count > 4 Then
                    TankData.Annular_tracks.Annular(Plate).FloormapDataWidthOffset = Words(24)(4)
                Else
                    TankData.Annular_tracks.Annular(Plate).FloormapDataWidthOffset = 0
                End If

            Else
                TankData.Annular_tracks.Annular(Plate).FloormapDataWidth = 0
                TankData.Annular_tracks.Annular(Plate).FloormapDataWidthOffset = 0
            End If

        Catch ex As Exception

        End Try

        ' An upper bound of NoOfTracks - 1 gives exactly NoOfTracks elements; for example, 4
        ' tracks gives indices 0 to 3. A count of 0 gives an empty array, and the loop below does
        ' not run.
        ReDim Preserve TankData.Annular_tracks.Annular(Plate).Annular_track(TankData.Annular_tracks.Annular(Plate).NoOfTracks - 1)
        For Tracks = 0 To TankData.Annular_tracks.Annular(Plate).NoOfTracks - 1
            Try

                ' Called once per track in ascending order. Track 0 searches from the top of
                ' appending, and each later track resumes at the marker that ended the one before.
                TrackLength = GetTrackData3D(Tracks, surface)

                Form1.LowerLabel = "Collecting information from Track " & (Tracks + 1) & " on Annular " & Plate + 1

                ' While the window is minimised, its caption shows progress with one dot per
                ' track. For example, Plate 1 and Tracks 2 give "Annular 2 ...".
                If FormParent.WindowState = FormWindowState.Minimized Then
                    FormParent.Text = "Annular " & Plate + 1 & " "
                    Dim y As Integer
                    For y = 1 To Tracks + 1
                        FormParent.Text = FormParent.Text & "."
                    Next
                    FormParent.Update()
                End If

                'this is for 1 track
                If TrackLength > 0 Then

                    Dim Start As Integer = TrackData(16)(0)
                    ' The second word of row 14 is converted to Boolean. A word that cannot be
                    ' converted throws, and the Catch below skips this track.
                    Dim dir As Boolean = TrackData(14)(1)


                    FillAnnularTracks3D(Plate, Tracks, dir, TrackLength, surface)

                End If


            Catch ex As Exception

            End Try
        Next
    End Sub

#End Region

#Region "VS data"

    ''' <summary>
    ''' Same flow as the 3D reader, except that a plate whose header is already complete is left
    ''' untouched. Its tracks are rebuilt from scratch rather than preserved.
    ''' </summary>
    Private Sub FillAnnularData(Plate As Integer, SinglePlateOnly As Integer, additional As Boolean)
        MachineName = "VS"

        Dim XConvert As Number_Conversion
        Dim Tracks As Integer
        Dim TrackLength As Integer


        Try
            If TankData.Annular_tracks.Annular.Length - 1 < Plate Then
                ReDim Preserve TankData.Annular_tracks.Annular(Plate + 1)
            End If
        Catch ex As Exception
            ReDim Preserve TankData.Annular_tracks.Annular(Plate + 1)
        End Try

        ' The header is read only if at least one of StartCorner, Theta, Height or Radius is still
        ' zero. A plate already loaded with all four non-zero keeps its existing header and
        ' tracks.
        If Not ((TankData.Annular_tracks.Annular(Plate).StartCorner <> 0) And (TankData.Annular_tracks.Annular(Plate).Theta <> 0) And
            (TankData.Annular_tracks.Annular(Plate).Height <> 0) And (TankData.Annular_tracks.Annular(Plate).Radius <> 0)) Then

            XConvert = New Number_Conversion

            Try
                TankData.Annular_tracks.Annular(Plate).Annular_number = GetRow()
                TankData.Annular_tracks.Annular(Plate).platelength = XConvert.ConvertDecimalSeparator_Integer(Words(1)(1))
                TankData.Annular_tracks.Annular(Plate).plateWidth = XConvert.ConvertDecimalSeparator_Integer(Words(2)(1))
                TankData.Annular_tracks.Annular(Plate).Radius = XConvert.ConvertDecimalSeparator_Integer(Words(3)(1))
                TankData.Annular_tracks.Annular(Plate).Height = XConvert.ConvertDecimalSeparator_Integer(Words(4)(1))
                TankData.Annular_tracks.Annular(Plate).Theta = XConvert.ConvertDecimalSeparator_Double(Words(5)(1))
                TankData.Annular_tracks.Annular(Plate).StartCorner = Words(6)(1)
                TankData.Annular_tracks.Annular(Plate).NoOfTracks = Words(7)(1)

                If Words(24).Count > 2 Then
                    TankData.Annular_tracks.Annular(Plate).FloormapDataWidth = Words(24)(2)
                    If Not TankData.Annular_tracks.Annular(Plate).FloormapDataWidth = 300 Then
                        ' Unlike the 3D reader, this does not check for a fifth word. With only
                        ' three or four words, this read throws into the Catch and the offset
                        ' keeps its previous value.
                        TankData.Annular_tracks.Annular(Plate).FloormapDataWidthOffset = Words(24)(4)
                    Else
                        TankData.Annular_tracks.Annular(Plate).FloormapDataWidthOffset = 0
                    End If

                Else
                    TankData.Annular_tracks.Annular(Plate).FloormapDataWidth = 0
                    TankData.Annular_tracks.Annular(Plate).FloormapDataWidthOffset = 0
                End If

            Catch ex As Exception

            End Try

            ' No Preserve here, so every existing track of this plate is discarded before the
            ' tracks are read again.
            ReDim TankData.Annular_tracks.Annular(Plate).Annular_track(TankData.Annular_tracks.Annular(Plate).NoOfTracks - 1)
            For Tracks = 0 To TankData.Annular_tracks.Annular(Plate).NoOfTracks - 1
                Try

                    TrackLength = GetTrackData(Tracks)

                    Form1.LowerLabel = "Collecting information from Track " & (Tracks + 1) & " on Annular " & Plate + 1

                    If FormParent.WindowState = FormWindowState.Minimized Then
                        FormParent.Text = "Annular " & Plate + 1 & " "
                        Dim y As Integer
                        For y = 1 To Tracks + 1
                            FormParent.Text = FormParent.Text & "."
                        Next
                        FormParent.Update()
                    End If

                    'this is for 1 track
                    If TrackLength > 0 Then


                        Dim Start As Integer = GetTrackDataValue(16, 0)
                        Dim dir As Boolean = TrackData(14)(1)


                        FillAnnularTracks(Plate, Tracks, dir, TrackLength)

                    End If


                Catch ex As Exception

                End Try
            Next

        End If
    End Sub

#End Region

#Region "common data"

    ''' <summary>
    ''' Returns the larger of the two positions, and Start when they are equal: (5, 9) and (9, 5)
    ''' both give 9.
    ''' </summary>
    Private Function GetTrackLength(ByVal Start As Integer, ByVal Ends As Integer) As Integer
        If Ends > Start Then
            GetTrackLength = Ends
        Else
            GetTrackLength = Start
        End If
    End Function

    Private Function GetTrackData3D(Num As Integer, surface As Common.SurfaceType) As Integer
        Dim Value As String
        Dim IsNumber As Integer
        Dim Start As Integer
        Dim Ends As Integer

        Dim TrackCount As Integer

        Dim x As Integer
        Dim y As Integer

        Dim no_of_defects_in_current_plate As Integer = 0

        ' The string comparison converts to a number, so this is true only for Num = 0. Only the
        ' first track looks for the exact line "Current Track : 1"; later tracks match the prefix
        ' from EndOfPreviousTrack onward.
        If (Num + 1) = "1" Then
            Value = "Current Track : " & Num + 1
            Start = FindMarker(Value)
        Else
            Value = "Current Track : "
            Start = FindMarker(Value, EndOfPreviousTrack)
        End If

        ' The track ends at the next TrackData marker after Start. Storing that marker in
        ' EndOfPreviousTrack is what lets the next track's search skip past this block.
        Ends = FindMarker("************ TrackData ************", Start)
        EndOfPreviousTrack = Ends

        TrackCount = 0
        ReDim Preserve TrackData(Ends - Start - 2)

        Try
            ' If the block has fewer than three lines, nothing is parsed, TrackCount stays 0 and
            ' the function returns -16. Otherwise the Exit Do below always ends the loop within
            ' the first pass of the For.
            Do Until (Start + 2) >= Ends

                For x = Start To Ends
                    ' Split with no arguments breaks on each whitespace character, so runs of
                    ' spaces produce empty words.
                    TrackData(TrackCount) = appending(x).Split()

                    ' Row 0, the "Current Track" line, is never scanned. In full rows, words from
                    ' index 3 onward are readings; "000" means no reading, and a word that cannot
                    ' be compared with the threshold is skipped by the inner Catch.
                    If TrackCount > 0 Then
                        If TrackData(TrackCount).Length >= 18 Then
                            For y = 3 To TrackData(TrackCount).Length - 1
                                Try

                                    If TrackData(TrackCount)(y) <> "000" Then
                                        If TrackData(TrackCount)(y) >= CommonAtt.importThreshold Then
                                            no_of_defects_in_current_plate += 1
                                        End If
                                    End If

                                Catch ex As Exception

                                End Try
                            Next
                        Else


                            ' A short row is widened to 65 words, with every word from index 3 set
                            ' to "000". Its first three words are kept, and it adds nothing to the
                            ' defect count.
                            ReDim Preserve TrackData(TrackCount)(64)

                            For y = 3 To TrackData(TrackCount).Length - 1
                                TrackData(TrackCount)(y) = "000"
                            Next

                        End If


                    End If
                    TrackCount += 1
                    If TrackCount = (Ends - Start) - 1 Then
                        Exit Do
                    End If
                Next
            Loop
        Catch ex As Exception

        End Try

        ' The count goes out only through this shared field, which the next track overwrites. It
        ' must be read before the following call.
        CommonAtt.no_defects_in_plate_temp = no_of_defects_in_current_plate

        ' Subtracts 16 from the rows read; for example, 39 rows give 23.
        Return TrackCount - 16
    End Function

    Private Function GetTrackData(Num As Integer) As Integer
        Dim Value As String
        Dim IsNumber As Integer
        Dim Start As Integer
        Dim Ends As Integer

        Dim no_of_defects_in_current_plate As Integer = 0

        Dim TrackCount As Integer

        Dim x As Integer
        Dim y As Integer

        If (Num + 1) = "1" Then


            Value = "Current Track : " & Num + 1
            Start = FindMarker(Value)
        Else
            Value = "Current Track : "
            Start = FindMarker(Value, EndOfPreviousTrack)
        End If

        Ends = FindMarker("************ TrackData ************", Start)
        EndOfPreviousTrack = Ends

        TrackCount = 0
        ReDim Preserve TrackData(Ends - Start - 2)
        Try
            Do Until (Start + 2) >= Ends

                For x = Start To Ends
                    TrackData(TrackCount) = appending(x).Split()

                    ' This extra Try keeps a failure in widening one row from stopping the rows
                    ' after it.
                    Try

                        If TrackCount > 0 Then
                            If TrackData(TrackCount).Length >= 18 Then
                                For y = 3 To TrackData(TrackCount).Length - 1
                                    Try

                                        If TrackData(TrackCount)(y) <> "000" Then
                                            If TrackData(TrackCount)(y) >= CommonAtt.importThreshold Then
                                                no_of_defects_in_current_plate += 1
                                            End If
                                        End If

                                    Catch ex As Exception
                                        ' Here an unreadable word ends the whole read of this
                                        ' track. That row is not counted, so the returned length
                                        ' shrinks and later rows keep older contents.
                                        Exit Do
                                    End Try

                                Next
                            Else
                                ' VS rows are padded only to 19 words, not the 65 used by the 3D
                                ' reader.
                                ReDim Preserve TrackData(TrackCount)(18)
                                For y = 3 To TrackData(TrackCount).Length - 1
                                    TrackData(TrackCount)(y) = "000"
                                Next


                            End If

                        End If

                    Catch ex As Exception

                    End Try

                    TrackCount += 1
                    If TrackCount = (Ends - Start) - 1 Then
                        Exit Do
                    End If
                Next

            Loop
        Catch ex As Exception

        End Try

        CommonAtt.no_defects_in_plate_temp = no_of_defects_in_current_plate

        Return TrackCount - 16
    End Function


    ''' <summary>
    ''' Looks for a line equal to Marker, returning the first matching index, or 0 when none is
    ''' found or appending is unset.
    ''' </summary>
    Private Function FindMarker(ByVal Marker As String) As Integer
        Dim ArrayCount As Integer
        Try
            For ArrayCount = 0 To appending.Length
                If appending(ArrayCount) = Marker Then
                    FindMarker = ArrayCount
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Prefix match from StartingPos onward. Lines that are Nothing or shorter than Marker are
    ''' skipped, and the result is 0 when nothing matches.
    ''' </summary>
    Private Function FindMarker(ByVal Marker As String, StartingPos As Integer) As Integer

        Dim ArrayCount As Integer
        Dim Length As Integer

        Length = Marker.Length
        Try
            For ArrayCount = StartingPos To appending.Length - 1
                If Not appending(ArrayCount) Is Nothing Then
                    If appending(ArrayCount).Length >= Length Then
                        If appending(ArrayCount).Substring(0, Length) = Marker Then
                            FindMarker = ArrayCount
                            Exit For
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Counts consecutive TrackData rows, starting at index, whose first word equals val, and
    ''' leaves the count in the shared NoOfDefects. For example, rows 5 to 7 starting with 12 and
    ''' row 8 with 13 give 3 for index 5 and val 12.
    ''' </summary>
    Private Function GetDeepDefectLength(index As Integer, val As Integer) As Integer
        NoOfDefects = 0
        While val = TrackData(index)(0)
            index += 1
            NoOfDefects += 1
            If index >= TrackData.Length Then
                Exit While
            End If
        End While
        Return NoOfDefects
    End Function

    ''' <summary>
    ''' Identifies a plate by its row and its position in that row.
    ''' </summary>
    Public Structure NonExistingPlate
        Dim RowIndex As Integer
        Dim PlateIndex As Integer
    End Structure
#End Region

    ''' <summary>
    ''' Adds one to a single TankData.Tank.Stats counter chosen by ten-point band of Loss. Losses
    ''' below 20 are counted nowhere.
    ''' </summary>
    Public Sub Stats(ByVal Loss As Integer, ByVal Row As Integer, ByVal Plate As Integer, ByVal Track As Integer, ByVal Trans As Boolean)
        Dim increment As Integer
        Dim xLoss As Integer

        Row += 1
        Plate += 1
        Track += 1


        xLoss = Loss

        Select Case xLoss

            ' Losses from 10 to 19 pass this case, but the inner test drops them. For example, a
            ' loss of 47 increments S4050, and 95 or more goes to S90100.
            Case Is >= 10
                If xLoss >= 20 Then
                    If xLoss < 30 Then
                        increment = TankData.Tank.Stats.S2030
                        increment = increment + 1
                        TankData.Tank.Stats.S2030 = increment
                    ElseIf xLoss < 40 Then
                        increment = TankData.Tank.Stats.S3040
                        increment = increment + 1
                        TankData.Tank.Stats.S3040 = increment
                    ElseIf xLoss < 50 Then
                        increment = TankData.Tank.Stats.S4050
                        increment = increment + 1
                        TankData.Tank.Stats.S4050 = increment
                    ElseIf xLoss < 60 Then
                        increment = TankData.Tank.Stats.S5060
                        increment = increment + 1
                        TankData.Tank.Stats.S5060 = increment
                    ElseIf xLoss < 70 Then
                        increment = TankData.Tank.Stats.S6070
                        increment = increment + 1
                        TankData.Tank.Stats.S6070 = increment
                    ElseIf xLoss < 80 Then
                        increment = TankData.Tank.Stats.S7080
                        increment = increment + 1
                        TankData.Tank.Stats.S7080 = increment
                    ElseIf xLoss < 90 Then
                        increment = TankData.Tank.Stats.S8090
                        increment = increment + 1
                        TankData.Tank.Stats.S8090 = increment
                    Else
                        increment = TankData.Tank.Stats.S90100
                        increment = increment + 1
                        TankData.Tank.Stats.S90100 = increment
                    End If
                End If
        End Select

    End Sub
End Class
