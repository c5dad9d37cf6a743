' Builds the print-layout rectangles for one plate and writes them into
' SinglePlateStruct.PlateCoor, working from the plate data in TankData. It produces one rectangle
' per scan track, plus rectangles for each track's Nots entries. The plate's datum corner sets two
' things: which edge tracks are measured from, and whether OverlapPlateBottom or OverlapPlateTop
' handles their vertical placement. That corner is shifted one corner clockwise when the
' orientation is "V". With the "Fixed" scan method every track runs from the same edge; with
' "Raster", alternate tracks switch edges. PlateDimens and Scale must already be set in PlateCoor,
' and FillTransDefects runs last for the chosen corner.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Partial Public Class DrawPlate
    Inherits FillGraphicData

#Region "PRINT"
    'Coordinates of main rectangle
    Private Sub FillTrackCoordinatesPRINT(Row As Integer, Plate As Integer)
        ' Row and Plate are 1-based, because every lookup into TankData subtracts one from them.
        ' The method returns nothing; all of its results land in SinglePlateStruct.PlateCoor,
        ' overwriting the track and Trans data left by any earlier plate.
        Dim NumberOfTracks As Integer
        Dim Track, Start, Ends, notLength, Length, Width As Integer
        Dim DefectWidth, DefectLength As Double
        Dim TrackData As New GraphicsData
        ' Kept as a Double so a fractional Scale survives into the strip height. Both the vertical
        ' offsets and each rectangle's Height are taken from this value.
        Dim trackH As Double
        ' Called first because trackH below is derived from the NumberOfTracks value that
        ' SetupTrackAndDefects leaves behind. It is handed zero-based indices, while the rest of
        ' this method subtracts one at each individual lookup.
        SetupTrackAndDefects(Row - 1, Plate - 1, NumberOfTracks, DefectLength, DefectWidth, SinglePlateStruct.PlateCoor.DefectLength, SinglePlateStruct.PlateCoor.DefectWidth, SinglePlateStruct.PlateCoor.Scale)
        ' Height of every track strip in drawing units; for example, 4 tracks at Scale 1.5 give a
        ' strip 6 high. Every track rectangle and every Nots rectangle below uses this same
        ' height.
        trackH = NumberOfTracks * SinglePlateStruct.PlateCoor.Scale
        ' An upper bound, not a count: a plate with 5 tracks gives 4, and each loop runs j from 0
        ' to this value. An empty track array gives -1, so no loop body runs and only
        ' FillTransDefects does any work.
        Track = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track.Length - 1
        ' Replaces the track array with fresh elements so that no rectangle from an earlier plate
        ' survives. Index j here corresponds to index j in the source track array throughout the
        ' method.
        ReDim SinglePlateStruct.PlateCoor.Track(Track)
        ' Cleared so that FillTransDefects refills it from nothing. If the datum matches none of
        ' the four corner codes, FillTransDefects is never reached and Trans stays Nothing.
        SinglePlateStruct.PlateCoor.Trans = Nothing
        ' An exception anywhere below ends the whole layout and is discarded by the empty Catch.
        ' PlateCoor is then left with whatever tracks were filled before the failure, and the
        ' method still finishes normally.
        Try
            Dim TankDatum As String = TankData.Tank.Row(Row - 1).Plates(Plate - 1).TankDatum.ToString()
            ' Upper-cased so that a datum stored in lower or mixed case still matches the BL, BR,
            ' TL and TR codes tested below.
            TankDatum = TankDatum.ToUpper()
            Dim ScanCond As String = TankData.Tank.Row(Row - 1).Plates(Plate - 1).ScanMethod.ToString()
            ScanCond.ToUpper()
            Dim Orientation As String = TankData.Tank.Row(Row - 1).Plates(Plate - 1).PlateOrientation
            Orientation.ToUpper()
            ' Only the exact stored value "V" triggers the remap; any other orientation keeps the
            ' datum as read.
            If Orientation = "V" Then
                ' A vertical plate moves the datum one corner clockwise around the plate: BL to
                ' TL, TL to TR, TR to BR and BR to BL. The layout below is then chosen as for that
                ' new corner, and FillTransDefects also receives the new corner.
                Select Case TankDatum
                    Case "BL"
                        TankDatum = "TL"
                    Case "BR"
                        TankDatum = "BL"
                    Case "TR"
                        TankDatum = "BR"
                    Case "TL"
                        TankDatum = "TR"
                End Select
            End If

            ' Each corner case reads the four plate edges, lays out the tracks, then calls
            ' FillTransDefects. Bottom corners hand vertical placement to OverlapPlateBottom and
            ' top corners to OverlapPlateTop; left corners measure from the left edge and right
            ' corners from the right edge.
            Select Case TankDatum
                Case "BL"
                    ' The edges are copied into locals once, before the loop, and reused for every
                    ' track of this corner.
                    Dim iPlateLeft As Integer = SinglePlateStruct.PlateCoor.PlateDimens.Left
                    Dim iPlateBottom As Integer = SinglePlateStruct.PlateCoor.PlateDimens.Bottom
                    Dim iPlateRight As Integer = SinglePlateStruct.PlateCoor.PlateDimens.Right
                    Dim iPlateTop As Integer = SinglePlateStruct.PlateCoor.PlateDimens.Top
                    ' Matching is case-sensitive against exactly "Fixed" and "Raster". Any other
                    ' scan method leaves every track rectangle at its default, although
                    ' FillTransDefects still runs after this Select.
                    Select Case ScanCond
                        Case "Fixed"
                            ' Fixed scan from the bottom-left: every track is anchored at the left
                            ' edge and counts its Nots from there.
                            For j = 0 To Track Step 1
                                Try 'Start
                                    ' Entry 0 of NotsArr is treated as a leading gap at the datum
                                    ' edge, and its length shifts the start of the track
                                    ' rectangle. If NotsArr is Nothing or empty, the Catch sets
                                    ' the gap to zero.
                                    Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(0).Ends
                                    Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(0).Start
                                    ' If Ends is smaller than Start, the gap is negative; the
                                    ' rectangle then starts outside the edge and is wider than
                                    ' Length.
                                    notLength = Ends - Start
                                Catch ex As Exception
                                    ' With a zero gap, the track starts exactly on the plate edge
                                    ' and its rectangle is the full Length wide.
                                    Ends = 0
                                    Start = 0
                                    notLength = 0
                                End Try
                                ' The scaled products are stored in Integer variables, so any
                                ' fraction is rounded. Worked example: Left 100, Scale 2,
                                ' NotsArr(0) from 0 to 5 and track Length 50 give a gap of 10 and
                                ' a Length of 100. The rectangle then starts at 110 and is 90
                                ' wide, ending at 200, which is Left plus Length.
                                Width = notLength * SinglePlateStruct.PlateCoor.Scale
                                ' The scaled track length is the total reach from the datum edge,
                                ' including the leading gap.
                                Length = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).Length * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(j).Rect.X = (iPlateLeft + Width)
                                Dim top As Integer = iPlateBottom - ((j + 1) * trackH)
                                ' No Y is assigned to the track rectangle in this method. The Nots
                                ' rectangles below copy Track(j).Rect.Y only after this call, so
                                ' their vertical position is whatever PlateCoor holds once it
                                ' returns, and this call must stay ahead of them.
                                OverlapPlateBottom(Row, Plate, SinglePlateStruct.PlateCoor, j, iPlateTop, iPlateBottom, trackH, SinglePlateStruct.PlateCoor.Scale, True)
                                ' Track length minus the leading gap, so the right end of the
                                ' rectangle lands at Left plus the scaled Length.
                                SinglePlateStruct.PlateCoor.Track(j).Rect.Width = Length - Width
                                SinglePlateStruct.PlateCoor.Track(j).Rect.Height = trackH
                                Dim Notsize As Integer
                                ' If NotsArr is Nothing, reading its Length throws, and Continue
                                ' For skips the Nots for this track only. The track rectangle
                                ' above has already been set by then.
                                Try
                                    Notsize = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr.Length - 1
                                Catch
                                    Continue For
                                End Try
                                ' Sized from the source array so that Nots index i lines up with
                                ' NotsArr index i. Element 0 stays at its default because the loop
                                ' below starts at 1.
                                ReDim Preserve SinglePlateStruct.PlateCoor.Track(j).Nots(Notsize)
                                ' Index 0 is skipped because it was already used as the leading
                                ' gap. When NotsArr holds a single element, Notsize is 0 and this
                                ' loop does not run.
                                For i = 1 To Notsize
                                    ' Only entries whose TrackNumber equals this track's 1-based
                                    ' number are placed; the others keep default rectangles in the
                                    ' Nots array.
                                    If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).TrackNumber = j + 1 Then 'TrackNumber = 0 for Not Position
                                        Ends = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).Ends)
                                        Start = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).Start)
                                        notLength = Ends - Start
                                        SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Width = notLength * SinglePlateStruct.PlateCoor.Scale
                                        SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Height = trackH
                                        ' Measured from the plate's left edge using the raw Start,
                                        ' not from the track's own X. For example, Left 100, Scale
                                        ' 2, Start 10 and Ends 15 give X 120 and width 10.
                                        SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.X = iPlateLeft + (Start * SinglePlateStruct.PlateCoor.Scale)
                                        ' Copying the track's Y puts each Nots rectangle in the
                                        ' strip of its own track.
                                        SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Y = SinglePlateStruct.PlateCoor.Track(j).Rect.Y
                                    End If
                                Next
                            Next
                        ' Raster scan: consecutive tracks alternate between the two edges
                        ' according to whether j is odd or even.
                        Case "Raster"
                            For j = 0 To Track Step 1
                                Try 'Start
                                    Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(0).Ends
                                    Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(0).Start
                                    notLength = Ends - Start
                                Catch ex As Exception
                                    Ends = 0
                                    Start = 0
                                    notLength = 0
                                End Try
                                Width = notLength * SinglePlateStruct.PlateCoor.Scale
                                Length = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).Length * SinglePlateStruct.PlateCoor.Scale
                                ' For an integer j, IEEERemainder(j, 2) is 0 when j is even and 1
                                ' or -1 when j is odd. This branch therefore takes odd tracks (j =
                                ' 1, 3, ...), which run from the right edge in this bottom-left
                                ' case; even tracks take the Else branch and reproduce the Fixed
                                ' layout.
                                If System.Math.IEEERemainder(j, 2) <> 0 Then
                                    ' Anchored at the right edge, the rectangle starts one Length
                                    ' in from the right. Example: Right 500, Length 100 and a gap
                                    ' of 10 give X 400.
                                    SinglePlateStruct.PlateCoor.Track(j).Rect.X = iPlateRight - Length
                                    Dim top As Integer = iPlateBottom - ((j + 1) * trackH)
                                    OverlapPlateBottom(Row, Plate, SinglePlateStruct.PlateCoor, j, iPlateTop, iPlateBottom, trackH, SinglePlateStruct.PlateCoor.Scale, True)
                                    ' The width excludes the leading gap, so for a right-running
                                    ' track the gap sits at the right edge. In the example above
                                    ' the width is 90 and the rectangle ends at 490.
                                    SinglePlateStruct.PlateCoor.Track(j).Rect.Width = Length - Width
                                    SinglePlateStruct.PlateCoor.Track(j).Rect.Height = trackH
                                    SinglePlateStruct.PlateCoor.Track(j).Rect.Height = trackH
                                    Dim Notsize As Integer
                                    Try
                                        Notsize = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr.Length - 1
                                    Catch
                                        Continue For
                                    End Try
                                    ' Same sizing rule as in the Fixed case, so Nots index i still
                                    ' matches NotsArr index i.
                                    ReDim Preserve SinglePlateStruct.PlateCoor.Track(j).Nots(Notsize)
                                    For i = 1 To Notsize
                                        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).TrackNumber = j + 1 Then 'TrackNumber = 0 for Not Position
                                            Ends = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).Ends)
                                            Start = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).Start)
                                            notLength = Ends - Start
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Width = notLength * SinglePlateStruct.PlateCoor.Scale
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Height = trackH
                                            ' Mirrored placement for a right-running track:
                                            ' positions count back from the right edge using Ends.
                                            ' Right 500, Scale 2, Start 10 and Ends 15 give X 470
                                            ' and width 10, so the rectangle spans 470 to 480.
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.X = iPlateRight - (Ends * SinglePlateStruct.PlateCoor.Scale)
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Y = SinglePlateStruct.PlateCoor.Track(j).Rect.Y
                                        End If
                                    Next
                                Else
                                    ' Even tracks, including track 0, repeat the Fixed left-edge
                                    ' layout exactly.
                                    SinglePlateStruct.PlateCoor.Track(j).Rect.X = iPlateLeft + Width
                                    Dim top As Integer = iPlateBottom - ((j + 1) * trackH)
                                    OverlapPlateBottom(Row, Plate, SinglePlateStruct.PlateCoor, j, iPlateTop, iPlateBottom, trackH, SinglePlateStruct.PlateCoor.Scale, True)
                                    SinglePlateStruct.PlateCoor.Track(j).Rect.Width = Length - Width
                                    SinglePlateStruct.PlateCoor.Track(j).Rect.Height = trackH
                                    Dim Notsize As Integer
                                    Try
                                        Notsize = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr.Length - 1
                                    Catch
                                        Continue For
                                    End Try
                                    ReDim Preserve SinglePlateStruct.PlateCoor.Track(j).Nots(Notsize)
                                    For i = 1 To Notsize
                                        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).TrackNumber = j + 1 Then 'TrackNumber = 0 for Not Position
                                            Ends = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).Ends)
                                            Start = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).Start)
                                            notLength = Ends - Start
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Width = notLength * SinglePlateStruct.PlateCoor.Scale
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Height = trackH
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.X = iPlateLeft + (Start * SinglePlateStruct.PlateCoor.Scale)
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Y = SinglePlateStruct.PlateCoor.Track(j).Rect.Y
                                        End If
                                    Next
                                End If
                            Next

                    End Select
                    ' Runs after every track of this corner has been placed, using the same edges,
                    ' strip height and possibly remapped datum. It also refills the Trans that was
                    ' cleared at the start.
                    FillTransDefects(Row, Plate, iPlateLeft, iPlateRight, iPlateTop, iPlateBottom, trackH, TankDatum)
                ' Bottom-right datum: tracks are measured from the right edge, and their vertical
                ' placement goes through OverlapPlateBottom.
                Case "BR"
                    Dim iPlateLeft As Integer = SinglePlateStruct.PlateCoor.PlateDimens.Left
                    Dim iPlateBottom As Integer = SinglePlateStruct.PlateCoor.PlateDimens.Bottom
                    Dim iPlateRight As Integer = SinglePlateStruct.PlateCoor.PlateDimens.Right
                    Dim iPlateTop As Integer = SinglePlateStruct.PlateCoor.PlateDimens.Top
                    Select Case ScanCond
                        Case "Fixed"
                            For j = 0 To Track Step 1
                                Try 'Start
                                    Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(0).Ends
                                    Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(0).Start
                                    notLength = Ends - Start
                                Catch ex As Exception
                                    Ends = 0
                                    Start = 0
                                    notLength = 0
                                End Try
                                Width = notLength * SinglePlateStruct.PlateCoor.Scale
                                Length = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).Length * SinglePlateStruct.PlateCoor.Scale
                                ' Here Width, Height and X are all set before OverlapPlateBottom
                                ' is called, whereas the bottom-left case sets Width and Height
                                ' after that call.
                                SinglePlateStruct.PlateCoor.Track(j).Rect.Width = Length - Width
                                SinglePlateStruct.PlateCoor.Track(j).Rect.Height = trackH
                                ' The rectangle begins one Length in from the right edge and,
                                ' being Length minus the gap wide, stops the gap short of that
                                ' edge.
                                SinglePlateStruct.PlateCoor.Track(j).Rect.X = iPlateRight - Length
                                OverlapPlateBottom(Row, Plate, SinglePlateStruct.PlateCoor, j, iPlateTop, iPlateBottom, trackH, SinglePlateStruct.PlateCoor.Scale, True)
                                Dim Notsize As Integer
                                Try
                                    Notsize = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr.Length - 1
                                Catch
                                    Continue For
                                End Try
                                ReDim Preserve SinglePlateStruct.PlateCoor.Track(j).Nots(Notsize)
                                For i = 1 To Notsize
                                    ' Nots for this track are placed only when their TrackNumber
                                    ' matches j + 1; the rest stay at their default rectangles.
                                    If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).TrackNumber = j + 1 Then 'TrackNumber = 0 for Not Position
                                        Ends = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).Ends)
                                        Start = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).Start)
                                        notLength = Ends - Start
                                        SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Width = notLength * SinglePlateStruct.PlateCoor.Scale
                                        SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Height = trackH
                                        ' Nots are counted back from the right edge using Ends,
                                        ' which matches the right-anchored track.
                                        SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.X = iPlateRight - (Ends * SinglePlateStruct.PlateCoor.Scale)
                                        SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Y = SinglePlateStruct.PlateCoor.Track(j).Rect.Y
                                    End If
                                Next
                            Next
                        ' Raster from the bottom-right mirrors the bottom-left case: odd tracks
                        ' run from the left edge and even tracks from the right.
                        Case "Raster"
                            For j = 0 To Track Step 1
                                Try 'Start
                                    Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(0).Ends
                                    Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(0).Start
                                    notLength = Ends - Start
                                Catch ex As Exception
                                    Ends = 0
                                    Start = 0
                                    notLength = 0
                                End Try
                                Width = notLength * SinglePlateStruct.PlateCoor.Scale
                                Length = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).Length * SinglePlateStruct.PlateCoor.Scale
                                ' Odd j: left-edge layout with a Start-based X for Nots, as in the
                                ' bottom-left Fixed case.
                                If System.Math.IEEERemainder(j, 2) <> 0 Then
                                    SinglePlateStruct.PlateCoor.Track(j).Rect.X = iPlateLeft + Width
                                    Dim top As Integer = iPlateBottom - ((j + 1) * trackH)
                                    OverlapPlateBottom(Row, Plate, SinglePlateStruct.PlateCoor, j, iPlateTop, iPlateBottom, trackH, SinglePlateStruct.PlateCoor.Scale, True)
                                    SinglePlateStruct.PlateCoor.Track(j).Rect.Width = Length - Width
                                    SinglePlateStruct.PlateCoor.Track(j).Rect.Height = trackH
                                    Dim Notsize As Integer
                                    Try
                                        Notsize = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr.Length - 1
                                    Catch
                                        Continue For
                                    End Try
                                    ReDim Preserve SinglePlateStruct.PlateCoor.Track(j).Nots(Notsize)
                                    For i = 1 To Notsize
                                        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).TrackNumber = j + 1 Then 'TrackNumber = 0 for Not Position
                                            Ends = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).Ends)
                                            Start = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).Start)
                                            notLength = Ends - Start
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Width = notLength * SinglePlateStruct.PlateCoor.Scale
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Height = trackH
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.X = iPlateLeft + (Start * SinglePlateStruct.PlateCoor.Scale)
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Y = SinglePlateStruct.PlateCoor.Track(j).Rect.Y
                                        End If
                                    Next
                                Else
                                    ' Even j, starting with track 0: right-edge layout, identical
                                    ' to Fixed for this corner.
                                    SinglePlateStruct.PlateCoor.Track(j).Rect.X = iPlateRight - Length
                                    Dim top As Integer = iPlateBottom - ((j + 1) * trackH)
                                    OverlapPlateBottom(Row, Plate, SinglePlateStruct.PlateCoor, j, iPlateTop, iPlateBottom, trackH, SinglePlateStruct.PlateCoor.Scale, True)
                                    SinglePlateStruct.PlateCoor.Track(j).Rect.Width = Length - Width
                                    SinglePlateStruct.PlateCoor.Track(j).Rect.Height = trackH
                                    Dim Notsize As Integer
                                    Try
                                        Notsize = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr.Length - 1
                                    Catch
                                        Continue For
                                    End Try
                                    ReDim Preserve SinglePlateStruct.PlateCoor.Track(j).Nots(Notsize)
                                    For i = 1 To Notsize
                                        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).TrackNumber = j + 1 Then 'TrackNumber = 0 for Not Position
                                            Ends = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).Ends)
                                            Start = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).Start)
                                            notLength = Ends - Start
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Width = notLength * SinglePlateStruct.PlateCoor.Scale
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Height = trackH
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.X = iPlateRight - (Ends * SinglePlateStruct.PlateCoor.Scale)
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Y = SinglePlateStruct.PlateCoor.Track(j).Rect.Y
                                        End If
                                    Next
                                End If
                            Next
                    End Select
                    ' Receives "BR", whether that was the stored datum or a vertical plate's
                    ' remapped "TR".
                    FillTransDefects(Row, Plate, iPlateLeft, iPlateRight, iPlateTop, iPlateBottom, trackH, TankDatum)
                ' Top-left datum: same left-edge layout as bottom-left, but vertical placement is
                ' handed to OverlapPlateTop.
                Case "TL"
                    Dim iPlateLeft As Integer = SinglePlateStruct.PlateCoor.PlateDimens.Left
                    Dim iPlateBottom As Integer = SinglePlateStruct.PlateCoor.PlateDimens.Bottom
                    Dim iPlateRight As Integer = SinglePlateStruct.PlateCoor.PlateDimens.Right
                    Dim iPlateTop As Integer = SinglePlateStruct.PlateCoor.PlateDimens.Top
                    Select Case ScanCond
                        Case "Fixed"
                            For j = 0 To Track Step 1
                                Try 'Start
                                    Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(0).Ends
                                    Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(0).Start
                                    notLength = Ends - Start
                                Catch ex As Exception
                                    Ends = 0
                                    Start = 0
                                    notLength = 0
                                End Try
                                Width = notLength * SinglePlateStruct.PlateCoor.Scale
                                Length = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).Length * SinglePlateStruct.PlateCoor.Scale
                                ' Left and Bottom are re-read from PlateDimens for every track
                                ' here, so a change to PlateDimens made by the previous
                                ' OverlapPlateTop call would be picked up. Right and Top, and
                                ' every other branch, keep the values read before the loop.
                                iPlateLeft = SinglePlateStruct.PlateCoor.PlateDimens.Left
                                iPlateBottom = SinglePlateStruct.PlateCoor.PlateDimens.Bottom
                                SinglePlateStruct.PlateCoor.Track(j).Rect.X = iPlateLeft + Width
                                Dim top As Integer = iPlateTop + ((j) * trackH)
                                ' As in the bottom cases, the track's Y comes only from what this
                                ' call leaves in PlateCoor, and the Nots below copy it afterwards.
                                OverlapPlateTop(Row, Plate, SinglePlateStruct.PlateCoor, j, iPlateTop, iPlateBottom, trackH, SinglePlateStruct.PlateCoor.Scale, True)
                                SinglePlateStruct.PlateCoor.Track(j).Rect.Width = Length - Width
                                SinglePlateStruct.PlateCoor.Track(j).Rect.Height = trackH
                                Dim Notsize As Integer
                                Try
                                    Notsize = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr.Length - 1
                                Catch
                                    Continue For
                                End Try
                                ReDim Preserve SinglePlateStruct.PlateCoor.Track(j).Nots(Notsize)
                                For i = 1 To Notsize
                                    If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).TrackNumber = j + 1 Then 'TrackNumber = 0 for Not Position
                                        Ends = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).Ends)
                                        Start = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).Start)
                                        notLength = Ends - Start
                                        SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Width = notLength * SinglePlateStruct.PlateCoor.Scale
                                        SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Height = trackH
                                        SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.X = iPlateLeft + (Start * SinglePlateStruct.PlateCoor.Scale)
                                        SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Y = SinglePlateStruct.PlateCoor.Track(j).Rect.Y
                                    End If
                                Next
                            Next
                        ' Raster from the top-left alternates the same way as bottom-left: odd
                        ' tracks run from the right edge and even tracks from the left.
                        Case "Raster"
                            For j = 0 To Track Step 1
                                Try 'Start
                                    Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(0).Ends
                                    Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(0).Start
                                    notLength = Ends - Start
                                Catch ex As Exception
                                    Ends = 0
                                    Start = 0
                                    notLength = 0
                                End Try
                                Width = notLength * SinglePlateStruct.PlateCoor.Scale
                                Length = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).Length * SinglePlateStruct.PlateCoor.Scale
                                If System.Math.IEEERemainder(j, 2) <> 0 Then
                                    ' Odd j: right-anchored rectangle starting one Length in from
                                    ' the right edge.
                                    SinglePlateStruct.PlateCoor.Track(j).Rect.X = iPlateRight - Length
                                    Dim top As Integer = iPlateTop + (j * trackH)
                                    OverlapPlateTop(Row, Plate, SinglePlateStruct.PlateCoor, j, iPlateTop, iPlateBottom, trackH, SinglePlateStruct.PlateCoor.Scale, True)
                                    SinglePlateStruct.PlateCoor.Track(j).Rect.Width = Length - Width
                                    SinglePlateStruct.PlateCoor.Track(j).Rect.Height = trackH
                                    Dim Notsize As Integer
                                    Try
                                        Notsize = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr.Length - 1
                                    Catch
                                        Continue For
                                    End Try
                                    ReDim Preserve SinglePlateStruct.PlateCoor.Track(j).Nots(Notsize)
                                    For i = 1 To Notsize
                                        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).TrackNumber = j + 1 Then 'TrackNumber = 0 for Not Position
                                            Ends = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).Ends)
                                            Start = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).Start)
                                            notLength = Ends - Start
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Width = notLength * SinglePlateStruct.PlateCoor.Scale
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Height = trackH
                                            ' Nots are counted back from the right edge using
                                            ' Ends, which keeps them aligned with the
                                            ' right-running track.
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.X = iPlateRight - (Ends * SinglePlateStruct.PlateCoor.Scale)
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Y = SinglePlateStruct.PlateCoor.Track(j).Rect.Y
                                        End If
                                    Next
                                Else
                                    ' Even j: left-anchored rectangle, with Nots measured forward
                                    ' from the left edge using Start.
                                    SinglePlateStruct.PlateCoor.Track(j).Rect.X = iPlateLeft + Width
                                    Dim top As Integer = iPlateTop + ((j) * trackH)
                                    OverlapPlateTop(Row, Plate, SinglePlateStruct.PlateCoor, j, iPlateTop, iPlateBottom, trackH, SinglePlateStruct.PlateCoor.Scale, True)
                                    SinglePlateStruct.PlateCoor.Track(j).Rect.Width = Length - Width
                                    SinglePlateStruct.PlateCoor.Track(j).Rect.Height = trackH
                                    Dim Notsize As Integer
                                    Try
                                        Notsize = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr.Length - 1
                                    Catch
                                        Continue For
                                    End Try
                                    ReDim Preserve SinglePlateStruct.PlateCoor.Track(j).Nots(Notsize)
                                    For i = 1 To Notsize
                                        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).TrackNumber = j + 1 Then 'TrackNumber = 0 for Not Position
                                            Ends = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).Ends)
                                            Start = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).Start)
                                            notLength = Ends - Start
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Width = notLength * SinglePlateStruct.PlateCoor.Scale
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Height = trackH
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.X = iPlateLeft + (Start * SinglePlateStruct.PlateCoor.Scale)
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Y = SinglePlateStruct.PlateCoor.Track(j).Rect.Y
                                        End If
                                    Next
                                End If
                            Next
                    End Select
                    ' Gets the same edges used for layout; the Left and Bottom values passed are
                    ' the ones last read inside the Fixed loop when that branch ran.
                    FillTransDefects(Row, Plate, iPlateLeft, iPlateRight, iPlateTop, iPlateBottom, trackH, TankDatum)
                ' Top-right datum: right-edge layout like bottom-right, with vertical placement
                ' handed to OverlapPlateTop.
                Case "TR"
                    Dim iPlateLeft As Integer = SinglePlateStruct.PlateCoor.PlateDimens.Left
                    Dim iPlateBottom As Integer = SinglePlateStruct.PlateCoor.PlateDimens.Bottom
                    Dim iPlateRight As Integer = SinglePlateStruct.PlateCoor.PlateDimens.Right
                    Dim iPlateTop As Integer = SinglePlateStruct.PlateCoor.PlateDimens.Top
                    Select Case ScanCond
                        Case "Fixed"
                            For j = 0 To Track Step 1
                                Try 'Start
                                    Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(0).Ends
                                    Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(0).Start
                                    notLength = Ends - Start
                                Catch ex As Exception
                                    Ends = 0
                                    Start = 0
                                    notLength = 0
                                End Try
                                Width = notLength * SinglePlateStruct.PlateCoor.Scale
                                Length = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).Length * SinglePlateStruct.PlateCoor.Scale
                                ' Same right-edge anchoring as the bottom-right Fixed case; only
                                ' the vertical placement call differs.
                                SinglePlateStruct.PlateCoor.Track(j).Rect.X = iPlateRight - Length
                                Dim top As Integer = iPlateTop + ((j) * trackH)
                                OverlapPlateTop(Row, Plate, SinglePlateStruct.PlateCoor, j, iPlateTop, iPlateBottom, trackH, SinglePlateStruct.PlateCoor.Scale, True)
                                SinglePlateStruct.PlateCoor.Track(j).Rect.Width = Length - Width
                                SinglePlateStruct.PlateCoor.Track(j).Rect.Height = trackH
                                Dim Notsize As Integer
                                Try
                                    Notsize = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr.Length - 1
                                Catch
                                    Continue For
                                End Try
                                ReDim Preserve SinglePlateStruct.PlateCoor.Track(j).Nots(Notsize)
                                For i = 1 To Notsize
                                    If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).TrackNumber = j + 1 Then 'TrackNumber = 0 for Not Position
                                        Ends = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).Ends)
                                        Start = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).Start)
                                        notLength = Ends - Start
                                        SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Width = notLength * SinglePlateStruct.PlateCoor.Scale
                                        SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Height = trackH
                                        ' An Ends-based X keeps these Nots mirrored against the
                                        ' right edge.
                                        SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.X = iPlateRight - (Ends * SinglePlateStruct.PlateCoor.Scale)
                                        SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Y = SinglePlateStruct.PlateCoor.Track(j).Rect.Y
                                    End If
                                Next
                            Next
                        ' Raster from the top-right: odd tracks run from the left edge, and even
                        ' tracks, starting with track 0, run from the right.
                        Case "Raster"
                            For j = 0 To Track Step 1
                                Try 'Start
                                    Ends = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(0).Ends
                                    Start = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(0).Start
                                    notLength = Ends - Start
                                Catch ex As Exception
                                    Ends = 0
                                    Start = 0
                                    notLength = 0
                                End Try
                                Width = notLength * SinglePlateStruct.PlateCoor.Scale
                                Length = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).Length * SinglePlateStruct.PlateCoor.Scale
                                If System.Math.IEEERemainder(j, 2) <> 0 Then
                                    ' Odd j: the rectangle starts after the gap on the left edge.
                                    SinglePlateStruct.PlateCoor.Track(j).Rect.X = iPlateLeft + Width
                                    Dim top As Integer = iPlateTop + ((j) * trackH)
                                    OverlapPlateTop(Row, Plate, SinglePlateStruct.PlateCoor, j, iPlateTop, iPlateBottom, trackH, SinglePlateStruct.PlateCoor.Scale, True)
                                    SinglePlateStruct.PlateCoor.Track(j).Rect.Width = Length - Width
                                    SinglePlateStruct.PlateCoor.Track(j).Rect.Height = trackH
                                    Dim Notsize As Integer
                                    Try
                                        Notsize = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr.Length - 1
                                    Catch
                                        Continue For
                                    End Try
                                    ReDim Preserve SinglePlateStruct.PlateCoor.Track(j).Nots(Notsize)
                                    For i = 1 To Notsize
                                        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).TrackNumber = j + 1 Then 'TrackNumber = 0 for Not Position
                                            Ends = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).Ends)
                                            Start = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).Start)
                                            notLength = Ends - Start
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Width = notLength * SinglePlateStruct.PlateCoor.Scale
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Height = trackH
                                            ' A Start-based X fits the left-running track.
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.X = iPlateLeft + (Start * SinglePlateStruct.PlateCoor.Scale)
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Y = SinglePlateStruct.PlateCoor.Track(j).Rect.Y
                                        End If
                                    Next
                                Else
                                    ' Even j: the rectangle starts one Length in from the right
                                    ' edge.
                                    SinglePlateStruct.PlateCoor.Track(j).Rect.X = iPlateRight - Length
                                    Dim top As Integer = iPlateTop + ((j) * trackH)
                                    OverlapPlateTop(Row, Plate, SinglePlateStruct.PlateCoor, j, iPlateTop, iPlateBottom, trackH, SinglePlateStruct.PlateCoor.Scale, True)
                                    SinglePlateStruct.PlateCoor.Track(j).Rect.Width = Length - Width
                                    SinglePlateStruct.PlateCoor.Track(j).Rect.Height = trackH
                                    Dim Notsize As Integer
                                    Try
                                        Notsize = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr.Length - 1
                                    Catch
                                        Continue For
                                    End Try
                                    ReDim Preserve SinglePlateStruct.PlateCoor.Track(j).Nots(Notsize)
                                    For i = 1 To Notsize
                                        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).TrackNumber = j + 1 Then 'TrackNumber = 0 for Not Position
                                            Ends = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).Ends)
                                            Start = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(j).NotsArr(i).Start)
                                            notLength = Ends - Start
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Width = notLength * SinglePlateStruct.PlateCoor.Scale
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Height = trackH
                                            ' An Ends-based X keeps right-running Nots mirrored.
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.X = iPlateRight - (Ends * SinglePlateStruct.PlateCoor.Scale)
                                            SinglePlateStruct.PlateCoor.Track(j).Nots(i).Rect.Y = SinglePlateStruct.PlateCoor.Track(j).Rect.Y
                                        End If
                                    Next
                                End If
                            Next
                    End Select
                    ' Final step for this corner. A datum outside the four codes reaches no
                    ' FillTransDefects call at all.
                    FillTransDefects(Row, Plate, iPlateLeft, iPlateRight, iPlateTop, iPlateBottom, trackH, TankDatum)
            End Select
        Catch ex As Exception
        End Try
        ' Forces a full garbage collection on every call, whether the layout finished or was cut
        ' short by an exception.
        GC.Collect()
    End Sub

#End Region

End Class
