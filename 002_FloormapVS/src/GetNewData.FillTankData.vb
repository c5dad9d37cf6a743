' Builds one plate of the in-memory tank model, TankData.Tank, from the scan data that is already
' loaded, as part of the GetNewData class. FillTankData first grows the row and plate arrays so
' the requested row and plate exist. It then copies header values from the Get* readers into the
' plate, sizes its normal and transverse track arrays and walks every track. For each track,
' GetTrackData or GetTrackData3D (chosen by surface) loads TrackData. That data supplies
' coordinates, the transverse and end flags and the track number before the matching Fill*Tracks
' routine stores the track's contents. Words and the Get* readers are read here, so they must hold
' the current file's data before the call, and the final trim of the Track array relies on the
' loop's count of normal tracks.
Imports System.IO
Imports System.Messaging
Imports System.Windows.Forms
Imports Newtonsoft.Json
Imports MilaBex
Imports System
Imports FloormapVS.Forms

Partial Public Class GetNewData
#Region "  Methods "
    ''' <summary>
    ''' Main method used to Seperate the Lines from the odd file collection and fill the Track / Plate arrays
    ''' </summary>
    ''' <param name="Row"> Row number</param>
    ''' <param name="Plate">Plate Number</param>
    ''' <param name="NoOfTrans">No of transverse tracks</param>
    ''' <param name="SinglePlateOnly">Single number id the job is to insert a plate after deletion or insertion</param>
    ''' <param name="additional">Boolean check for additional tracks</param>
    ''' <param name="surface">track surface: both, bottom or top surfaces</param>
    ''' <param name="appendDefects_3D">If this is 3D and tracks from bottom and top are scanned then this is for when the tracks are appended together</param>
    Private Sub FillTankData(ByVal Row As Integer, ByVal Plate As Integer, ByVal NoOfTrans As Integer, ByVal SinglePlateOnly As Integer, ByVal additional As Boolean, ByVal surface As Common.SurfaceType, ByVal appendDefects_3D As Boolean)
        Dim x As Integer, isTransverse As Boolean, endFlag As Boolean
        Dim Track_i As Integer, TranVerse_i As Integer, Tran As Integer, Track As Integer
        Dim trackDataCount As Integer, normals As Integer
        Dim u As Integer
        Dim TotalTracks As Integer
        ' Track width used in the overlap formula: VS2 and unrecognised machines use 250, and FM3D
        ' takes its configured 3D width.
        Dim trackWidth As Integer = 250
        Select Case Common.CommonAtt.MachineUsed
            Case Common.MachineType.VS2
                trackWidth = 250
            Case Common.MachineType.FM3D
                trackWidth = Common.CommonAtt.TrackWidth3D
            Case Else : trackWidth = 250
        End Select
        ' Grows the row array, keeping existing rows, so index Row is valid; a smaller Row leaves
        ' the array as it is.
        If TankData.Tank.Row.Length - 1 < Row Then ReDim Preserve TankData.Tank.Row(Row)
        Try
            ' Ensures the row has a plate array large enough for Plate. A missing array, or any
            ' failure while checking, falls back to a one-element array, which the resize below
            ' replaces when SinglePlateOnly is 0.
            If TankData.Tank.Row(Row).Plates IsNot Nothing Then
                If TankData.Tank.Row(Row).Plates.Length - 1 < Plate Then ReDim Preserve TankData.Tank.Row(Row).Plates(Plate)
            Else
                ReDim Preserve TankData.Tank.Row(Row).Plates(0)
            End If

        Catch ex As Exception
            ReDim Preserve TankData.Tank.Row(Row).Plates(0)
        End Try
        Try
            ' The row's plate count comes from AvailableFiles; if that lookup fails, the previous
            ' count is kept.
            TankData.Tank.Row(Row).NoOfPlatesInRow = AvailableFiles(Row)
        Catch ex As Exception
        End Try


        ' Row IDs are one-based, so Row 0 gets ID 1.
        TankData.Tank.Row(Row).ID = Convert.ToInt32(CStr(Row + 1))
        ' The whole row is resized only when SinglePlateOnly is 0; a non-zero value leaves the
        ' existing plate array untouched.
        If SinglePlateOnly = 0 Then
            If additional = False Then
                If appendDefects_3D = False Then
                    ' A plain pass clears the row and allocates exactly NoOfPlatesInRow plates,
                    ' discarding earlier plate data; an appended 3D pass skips this so the other
                    ' surface's plates survive.
                    ReDim TankData.Tank.Row(Row).Plates(TankData.Tank.Row(Row).NoOfPlatesInRow - 1)
                End If
            Else  'Populate additional if additional tracks are needed
                ' For additional tracks the array only grows: with 5 plates allocated and a count
                ' of 3 the length stays 5, and with a count of 7 it grows to 7 while keeping the
                ' existing plates.
                If TankData.Tank.Row(Row).NoOfPlatesInRow < TankData.Tank.Row(Row).Plates.Length Then
                    ReDim Preserve TankData.Tank.Row(Row).Plates(TankData.Tank.Row(Row).Plates.Length - 1)
                Else
                    ReDim Preserve TankData.Tank.Row(Row).Plates(TankData.Tank.Row(Row).NoOfPlatesInRow - 1)
                End If
            End If
        End If

        ' Plate ID is the string concatenation of the one-based row and plate numbers, so Row 1,
        ' Plate 11 gives "2" & "12" = 212.
        TankData.Tank.Row(Row).Plates(Plate).ID = Convert.ToInt32((Row + 1) & (Plate + 1))
        TankData.Tank.Row(Row).Plates(Plate).Row = GetRow()
        TankData.Tank.Row(Row).Plates(Plate).PlateNumber = GetPlate()
        ' Operator text joins the operator and the equipment serial with the shared split string,
        ' and the next line strips surrounding spaces.
        TankData.Tank.Row(Row).Plates(Plate).Operator = GetOperator() & Common.CommonAtt.SplitString & EquipmentSerial()
        TankData.Tank.Row(Row).Plates(Plate).Operator = TankData.Tank.Row(Row).Plates(Plate).Operator.Trim(" "c)
        TankData.Tank.Row(Row).Plates(Plate).Dates = TankData.Tank.InspDate
        TankData.Tank.Row(Row).Plates(Plate).PlateOrientation = GetPlateOrientation()
        TankData.Tank.Row(Row).Plates(Plate).TankDatum = GetTankDatum()
        TankData.Tank.Row(Row).Plates(Plate).PlateWidth = GetPlateWidth()
        TankData.Tank.Row(Row).Plates(Plate).PlateLength = GetPlateLength()
        TankData.Tank.Row(Row).Plates(Plate).NoOfTracks = NumberOfTracks()
        TankData.Tank.Row(Row).Plates(Plate).ScanMethod = GetScanMode()
        TankData.Tank.Row(Row).Plates(Plate).SideOffset = GetWidthOffset()
        TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidth = GetFloormapScanWidth()
        ' The offset centres a narrower scan within a width of 300. Width 250 gives (300 - 250) /
        ' 2 = 25 on each side and width 300 gives 0, while any other width, or one holding its
        ' default value, leaves the offset unchanged. VS1 machines always use 0.
        If Common.CommonAtt.MachineUsed <> Common.MachineType.VS1 Then
            If TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidth <> Nothing Then
                Select Case TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidth
                    Case 250
                        TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset = (300 - TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidth) / 2
                    Case 300
                        TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset = 0
                    Case Else
                End Select
            End If
        Else
            TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset = 0
        End If
        TankData.Tank.Row(Row).Plates(Plate).NoOfTransverseTracks = GetNoOfTranverse()

        ' The loop below visits normal and transverse tracks in one sequence and tells them apart
        ' per track from the data, so it runs over both counts together.
        TotalTracks = TankData.Tank.Row(Row).Plates(Plate).NoOfTracks + TankData.Tank.Row(Row).Plates(Plate).NoOfTransverseTracks
        ' Track arrays are rebuilt empty on a plain load and on non-FM3D additional loads. An
        ' appended 3D pass or an FM3D additional load uses Preserve, so the second surface adds to
        ' the tracks already stored.
        If additional = False Then
            If appendDefects_3D = False Then
                ReDim TankData.Tank.Row(Row).Plates(Plate).Track(TankData.Tank.Row(Row).Plates(Plate).NoOfTracks - 1)
                ReDim TankData.Tank.Row(Row).Plates(Plate).Transverse(TankData.Tank.Row(Row).Plates(Plate).NoOfTransverseTracks - 1)
            Else
                ReDim Preserve TankData.Tank.Row(Row).Plates(Plate).Track(TankData.Tank.Row(Row).Plates(Plate).NoOfTracks - 1)
                ReDim Preserve TankData.Tank.Row(Row).Plates(Plate).Transverse(TankData.Tank.Row(Row).Plates(Plate).NoOfTransverseTracks - 1)
            End If
        ElseIf Common.CommonAtt.MachineUsed = Common.MachineType.FM3D Then
            ReDim Preserve TankData.Tank.Row(Row).Plates(Plate).Track(TankData.Tank.Row(Row).Plates(Plate).NoOfTracks - 1)
            ReDim Preserve TankData.Tank.Row(Row).Plates(Plate).Transverse(TankData.Tank.Row(Row).Plates(Plate).NoOfTransverseTracks - 1)
        Else
            ReDim TankData.Tank.Row(Row).Plates(Plate).Track(TankData.Tank.Row(Row).Plates(Plate).NoOfTracks - 1)
            ReDim TankData.Tank.Row(Row).Plates(Plate).Transverse(TankData.Tank.Row(Row).Plates(Plate).NoOfTransverseTracks - 1)
        End If
        Track_i = 0
        TranVerse_i = 0
        Tran = 0
        Track = 0
        ' Words(11)(1) and Words(12)(1) act as switches for filling normal and transverse tracks;
        ' a missing or unconvertible entry yields 0, which turns that kind off.
        Try
            Track = Words(11)(1)
        Catch ex As Exception
            Track = 0
        End Try
        Try
            Tran = Words(12)(1)
        Catch ex As Exception
            Tran = 0
        End Try

        u = 0

        ' Import progress restarts at 0 for each plate.
        Common.CommonAtt.ImportPorgress = 0
        normals = 0
        ' Each track runs in its own Try, so an exception on one track, such as an index past the
        ' end of the Track array, skips the rest of that track and moves on to the next.
        For x = 0 To TotalTracks - 1
            Try
                ' Both uses the 2D reader, while Top or Bottom use the 3D reader for that surface.
                ' A positive count means TrackData now holds data for track x.
                Select Case surface
                    Case Common.SurfaceType.Both
                        trackDataCount = GetTrackData(x)
                    Case Common.SurfaceType.Bottom
                        trackDataCount = GetTrackData3D(x, surface)
                    Case Common.SurfaceType.Top
                        trackDataCount = GetTrackData3D(x, surface)
                    Case Else : trackDataCount = GetTrackData(x)
                End Select
                ' Status text reports one-based track, plate and row numbers against the row's
                ' plate count and the number of rows.
                Form1.LowerLabel = "Collecting information from Track " & x + 1 & " on Plate " & Plate + 1 & " of " & TankData.Tank.Row(Row).NoOfPlatesInRow & ", Row " & Row + 1 & " of " & TankData.Tank.Row.Length

                ' While the main window is minimised, its caption shows progress instead: Row 2,
                ' Plate 3 at x = 4 reads "Row 2, Plate 3 ....." with x + 1 = 5 dots.
                If FormParent.WindowState = FormWindowState.Minimized Then
                    FormParent.Text = "Row " & Row + 1 & ", Plate " & Plate + 1 & " "
                    For u = 1 To x + 1
                        FormParent.Text &= "."
                    Next
                    FormParent.Update()
                End If

                If trackDataCount > 0 Then 'if track data exists
                    ' Track_i is read from field 16 but then replaced by the one-based track
                    ' number in TrackData(0)(3), converted to a zero-based index.
                    Track_i = TrackData(16)(0)

                    ' isTransverse and endFlag keep their values between iterations, so the
                    ' no-data branch below reuses the kind of the last track that had data (False
                    ' before any).
                    isTransverse = TrackData(13)(1)
                    endFlag = TrackData(14)(1)
                    Track_i = TrackData(0)(3) - 1
                    If isTransverse = False Then
                        ' FM3D coordinates depend on plate layout. Horizontal plates keep X but
                        ' swap Y1 and Y2 when the datum is TR or TL, and other orientations swap
                        ' the axes, so X1 = Y2, Y1 = X2, X2 = Y1 and Y2 = X1. Other machines copy
                        ' the readers straight through.
                        If Common.CommonAtt.MachineUsed = Common.MachineType.FM3D Then
                            If TankData.Tank.Row(Row).Plates(Plate).PlateOrientation.ToUpper = "H" Then
                                If TankData.Tank.Row(Row).Plates(Plate).TankDatum = "TR" Or TankData.Tank.Row(Row).Plates(Plate).TankDatum = "TL" Then
                                    TankData.Tank.Row(Row).Plates(Plate).Track(x).Y1 = GetY2()
                                    TankData.Tank.Row(Row).Plates(Plate).Track(x).Y2 = GetY1()
                                Else
                                    TankData.Tank.Row(Row).Plates(Plate).Track(x).Y1 = GetY1()
                                    TankData.Tank.Row(Row).Plates(Plate).Track(x).Y2 = GetY2()
                                End If
                                TankData.Tank.Row(Row).Plates(Plate).Track(x).X1 = GetX1()
                                TankData.Tank.Row(Row).Plates(Plate).Track(x).X2 = GetX2()
                            Else
                                TankData.Tank.Row(Row).Plates(Plate).Track(x).X1 = GetY2()
                                TankData.Tank.Row(Row).Plates(Plate).Track(x).Y1 = GetX2()
                                TankData.Tank.Row(Row).Plates(Plate).Track(x).X2 = GetY1()
                                TankData.Tank.Row(Row).Plates(Plate).Track(x).Y2 = GetX1()
                            End If
                        Else
                            TankData.Tank.Row(Row).Plates(Plate).Track(x).X1 = GetX1()
                            TankData.Tank.Row(Row).Plates(Plate).Track(x).Y1 = GetY1()
                            TankData.Tank.Row(Row).Plates(Plate).Track(x).X2 = GetX2()
                            TankData.Tank.Row(Row).Plates(Plate).Track(x).Y2 = GetY2()
                        End If


                        ' For later tracks, the overlap is the average shortfall between where x
                        ' tracks of trackWidth would end and where this track starts (Y for
                        ' horizontal plates, X otherwise). Example: trackWidth 250, x = 2, start
                        ' 480 and offset 0 give (10 + 500 - 480) \ 2 = 15; with an offset of 25,
                        ' 100 is subtracted first, giving -70 \ 2 = -35. VS1 tracks, and tracks
                        ' starting at or past PlateLength - SideOffset, get 0.
                        If x >= 1 Then
                            If (Common.CommonAtt.MachineUsed = Common.MachineType.VS1) Then
                                TankData.Tank.Row(Row).Plates(Plate).Track(x).Overlap = 0
                            ElseIf Math.Min(TankData.Tank.Row(Row).Plates(Plate).Track(x).X1, TankData.Tank.Row(Row).Plates(Plate).Track(x).X2) >= TankData.Tank.Row(Row).Plates(Plate).PlateLength - TankData.Tank.Row(Row).Plates(Plate).SideOffset Then
                                TankData.Tank.Row(Row).Plates(Plate).Track(x).Overlap = 0
                            Else
                                If TankData.Tank.Row(Row).Plates(Plate).PlateOrientation.ToUpper = "H" Then
                                    TankData.Tank.Row(Row).Plates(Plate).Track(x).Overlap = 10 + (trackWidth * x) - Math.Min(TankData.Tank.Row(Row).Plates(Plate).Track(x).Y1, TankData.Tank.Row(Row).Plates(Plate).Track(x).Y2)
                                    If TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset > 0 Then
                                        TankData.Tank.Row(Row).Plates(Plate).Track(x).Overlap -= 2 * TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset * x
                                    End If
                                    TankData.Tank.Row(Row).Plates(Plate).Track(x).Overlap = TankData.Tank.Row(Row).Plates(Plate).Track(x).Overlap \ x
                                Else
                                    TankData.Tank.Row(Row).Plates(Plate).Track(x).Overlap = 10 + (trackWidth * x) - Math.Min(TankData.Tank.Row(Row).Plates(Plate).Track(x).X1, TankData.Tank.Row(Row).Plates(Plate).Track(x).X2)
                                    If TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset > 0 Then
                                        TankData.Tank.Row(Row).Plates(Plate).Track(x).Overlap -= x * (2 * TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset)
                                    End If
                                    TankData.Tank.Row(Row).Plates(Plate).Track(x).Overlap = TankData.Tank.Row(Row).Plates(Plate).Track(x).Overlap \ x
                                End If
                            End If
                        Else
                            ' The first track gets a fixed overlap of 10 plus any centring offset,
                            ' and SideOffset becomes 10 + offset, for example 35 for a 250 wide
                            ' scan. Because this runs at x = 0, later tracks compare against the
                            ' updated SideOffset.
                            TankData.Tank.Row(Row).Plates(Plate).Track(x).Overlap = 10
                            If TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset > 0 Then
                                TankData.Tank.Row(Row).Plates(Plate).Track(x).Overlap += TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset
                                TankData.Tank.Row(Row).Plates(Plate).SideOffset = 10 + TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset
                            End If
                        End If
                        ' Normal tracks are stored by Track_i from the data, not by x. Each stored
                        ' normal track resets the transverse index and adds to normals, which
                        ' later sets the Track array length.
                        If Track > 0 Then
                            Select Case surface 'fill normal tracks
                                Case Common.SurfaceType.Both
                                    FillNormalTracks(Row, Plate, Track_i, endFlag, trackDataCount)
                                Case Common.SurfaceType.Bottom
                                    FillNormalTracks3D(Row, Plate, Track_i, endFlag, trackDataCount, Common.SurfaceType.Bottom, appendDefects_3D)
                                Case Common.SurfaceType.Top
                                    FillNormalTracks3D(Row, Plate, Track_i, endFlag, trackDataCount, Common.SurfaceType.Top, appendDefects_3D)
                                Case Else
                                    FillNormalTracks(Row, Plate, Track_i, endFlag, trackDataCount)
                            End Select
                            TranVerse_i = 0
                            normals += 1
                        End If
                    Else
                        ' Transverse tracks are stored in order of appearance; because each normal
                        ' track resets TranVerse_i, numbering restarts at 0 after every normal
                        ' track.
                        If Tran > 0 Then
                            Select Case surface
                                Case Common.SurfaceType.Both
                                    FillTransverseTracks(Row, Plate, TranVerse_i, endFlag, trackDataCount)
                                Case Common.SurfaceType.Bottom 'surface is bottom
                                    FillTransverseTracks3D(Row, Plate, TranVerse_i, endFlag, trackDataCount, Common.SurfaceType.Bottom, appendDefects_3D)
                                Case Common.SurfaceType.Top 'surface top
                                    FillTransverseTracks3D(Row, Plate, TranVerse_i, endFlag, trackDataCount, Common.SurfaceType.Top, appendDefects_3D)
                                Case Else
                                    FillTransverseTracks(Row, Plate, TranVerse_i, endFlag, trackDataCount)
                            End Select
                            TranVerse_i += 1
                        End If
                    End If
                Else 'if data < 0 then na data
                    ' With no data, a normal track still gets its coordinates and is counted, so
                    ' the Track array keeps a slot for it. Unlike the data branch, the
                    ' non-horizontal FM3D case swaps ends rather than axes: X1 = GetX2, Y1 =
                    ' GetY2, X2 = GetX1, Y2 = GetY1.
                    If isTransverse = False Then 'if normals data
                        If Track > 0 Then
                            If Common.CommonAtt.MachineUsed = Common.MachineType.FM3D Then
                                If TankData.Tank.Row(Row).Plates(Plate).PlateOrientation.ToUpper = "H" Then
                                    If TankData.Tank.Row(Row).Plates(Plate).TankDatum = "TR" Or TankData.Tank.Row(Row).Plates(Plate).TankDatum = "TL" Then
                                        TankData.Tank.Row(Row).Plates(Plate).Track(x).Y1 = GetY2()
                                        TankData.Tank.Row(Row).Plates(Plate).Track(x).Y2 = GetY1()
                                    Else
                                        TankData.Tank.Row(Row).Plates(Plate).Track(x).Y1 = GetY1()
                                        TankData.Tank.Row(Row).Plates(Plate).Track(x).Y2 = GetY2()
                                    End If

                                    TankData.Tank.Row(Row).Plates(Plate).Track(x).X1 = GetX1()
                                    TankData.Tank.Row(Row).Plates(Plate).Track(x).X2 = GetX2()
                                Else
                                    TankData.Tank.Row(Row).Plates(Plate).Track(x).X1 = GetX2()
                                    TankData.Tank.Row(Row).Plates(Plate).Track(x).Y1 = GetY2()
                                    TankData.Tank.Row(Row).Plates(Plate).Track(x).X2 = GetX1()
                                    TankData.Tank.Row(Row).Plates(Plate).Track(x).Y2 = GetY1()
                                End If
                            Else
                                TankData.Tank.Row(Row).Plates(Plate).Track(x).X1 = GetX1()
                                TankData.Tank.Row(Row).Plates(Plate).Track(x).Y1 = GetY1()
                                TankData.Tank.Row(Row).Plates(Plate).Track(x).X2 = GetX2()
                                TankData.Tank.Row(Row).Plates(Plate).Track(x).Y2 = GetY2()
                            End If

                            ' Here only VS1 computes an overlap for later tracks, checking against
                            ' PlateWidth rather than PlateLength and measuring on Y for both
                            ' orientations; on other machines the overlap of a later empty track
                            ' is not set here.
                            If x >= 1 Then
                                If Common.CommonAtt.MachineUsed = Common.MachineType.VS1 Then
                                    TankData.Tank.Row(Row).Plates(Plate).Track(x).Overlap = 0
                                    If Math.Min(TankData.Tank.Row(Row).Plates(Plate).Track(x).X1, TankData.Tank.Row(Row).Plates(Plate).Track(x).X2) >= TankData.Tank.Row(Row).Plates(Plate).PlateWidth - TankData.Tank.Row(Row).Plates(Plate).SideOffset Then
                                        TankData.Tank.Row(Row).Plates(Plate).Track(x).Overlap = 0
                                    Else
                                        If TankData.Tank.Row(Row).Plates(Plate).PlateOrientation.ToUpper = "H" Then
                                            TankData.Tank.Row(Row).Plates(Plate).Track(x).Overlap = 10 + (trackWidth * x) - Math.Min(TankData.Tank.Row(Row).Plates(Plate).Track(x).Y1, TankData.Tank.Row(Row).Plates(Plate).Track(x).Y2)
                                            TankData.Tank.Row(Row).Plates(Plate).Track(x).Overlap = TankData.Tank.Row(Row).Plates(Plate).Track(x).Overlap \ x
                                        Else
                                            TankData.Tank.Row(Row).Plates(Plate).Track(x).Overlap = 10 + (trackWidth * x) - Math.Min(TankData.Tank.Row(Row).Plates(Plate).Track(x).Y1, TankData.Tank.Row(Row).Plates(Plate).Track(x).Y2)
                                            TankData.Tank.Row(Row).Plates(Plate).Track(x).Overlap = TankData.Tank.Row(Row).Plates(Plate).Track(x).Overlap \ x
                                        End If
                                    End If
                                End If
                            Else
                                ' The first empty track starts from 0 rather than 10, plus any
                                ' centring offset, which also resets SideOffset to 10 + offset.
                                TankData.Tank.Row(Row).Plates(Plate).Track(x).Overlap = 0
                                If TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset > 0 Then
                                    TankData.Tank.Row(Row).Plates(Plate).Track(x).Overlap += TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset
                                    TankData.Tank.Row(Row).Plates(Plate).SideOffset = 10 + TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset
                                End If
                            End If
                            normals += 1
                        End If
                    Else
                        ' A transverse track without data is not filled but still advances
                        ' TranVerse_i, so the transverse tracks after it keep their positions.
                        If Tran > 0 Then
                            TranVerse_i += 1
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
        Next
        ' Forces a garbage collection after each plate is built.
        GC.Collect()
        ' Trims Track to the number of normal tracks counted. With none, the upper bound of -1
        ' leaves an empty array.
        ReDim Preserve TankData.Tank.Row(Row).Plates(Plate).Track(normals - 1)

    End Sub
#End Region
End Class
