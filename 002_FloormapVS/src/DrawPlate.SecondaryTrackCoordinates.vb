' Computes screen rectangles for one plate of the secondary tank and stores them in
' SinglePlateStruct.PlateCoor: one rectangle for each scan track and one for each not on that
' track. It then hands off to SecondaryFillTransDefects for horizontal plates or
' SecondaryVerticalTransDefects for vertical ones. Three fields of the plate in TankData.SecTank
' pick one of sixteen placement loops: orientation (H or V), datum corner (BL, BR, TL, TR) and
' scan method (Fixed or Raster). SetupTrackAndDefects runs first with the TrGroup variable that
' later sets every track's thickness, and an Overlap* routine is called once per track inside each
' loop. The nots copy their cross-axis position from their track after that call. System.Math is
' imported for IEEERemainder, which the Raster loops use to tell odd track indexes from even ones.
Imports System.Math

Partial Public Class DrawPlate
    Inherits FillGraphicData

#Region "Secondary Plate Fill"
    ''' <summary>
    ''' Row and Plate are 1-based positions in TankData.SecTank, so every lookup here subtracts one.
    ''' The Overlap* calls and the final hand-off receive them unchanged. The only output is the
    ''' state left in SinglePlateStruct.PlateCoor; nothing is returned, and the local GraphicsData
    ''' object is never read.
    ''' </summary>
    Private Sub SecondaryFillTrackCoordinates(ByVal Row As Integer, ByVal Plate As Integer)
        '-------------------------------------------------------------
        ' PURPOSE: ACTIVATE ELEMENT TRACKS, ASSIGN SCREEN COORDINATES,
        ' ASSIGN ELEMENT STRUCTURE INFORMATION, GET VERTICAL NOTS FROM
        ' THE TANK DATA, AND DRAW THEM ON THE SCREEN.
        '-------------------------------------------------------------
        Dim GData As New GraphicsData        ' Local graphic object
        ' Not assigned in this method before SetupTrackAndDefects is called, yet every branch
        ' multiplies it by Scale to get track thickness, so its value is whatever that call
        ' leaves, or 0. Example: TrGroup 4 at Scale 2.5 gives a 10-unit track.
        Dim TrGroup As Integer               ' Track group
        Dim TrackGroup As Double             ' Use to get track groups
        Dim DimAdj As Double                ' Dimension adjustment

        ' Set before SetupTrackAndDefects because these same two fields are passed into that call.
        ' Example: Scale 2 gives a defect length of 30.
        SinglePlateStruct.PlateCoor.DefectLength = 15 * SinglePlateStruct.PlateCoor.Scale

        ' The multiply happens before the divide, and VB's / is floating-point division, so the
        ' fraction is kept. Scale 2 gives 500 / 16 = 31.25, and Scale 1 gives 15.625.
        SinglePlateStruct.PlateCoor.DefectWidth = ((250 * SinglePlateStruct.PlateCoor.Scale) / 16)

        ' Receives zero-based indexes (Row 3 and Plate 2 become 2 and 1), plus TrGroup,
        ' TrackGroup, DimAdj and the two defect sizes just set. This call is outside the Try
        ' below, so an exception it raises reaches the caller instead of being absorbed.
        SetupTrackAndDefects(Row - 1, Plate - 1, TrGroup, TrackGroup, DimAdj,
                    SinglePlateStruct.PlateCoor.DefectLength, SinglePlateStruct.PlateCoor.DefectWidth,
                    SinglePlateStruct.PlateCoor.Scale)
        Dim MaxTracks As Integer
        ' This is the highest track index, not the count. A plate with 12 tracks gives 11, and an
        ' empty Track array gives -1, so every For loop below runs zero times. Like the call
        ' above, this line is outside the Try, so Row or Plate of 0 raises an index exception to
        ' the caller.
        MaxTracks = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track.Length - 1

        Dim Ends As Integer                    ' Used to resize scaling
        Dim Start As Integer                   ' Used to resize scaling
        Dim length As Integer                  ' Used to resize scaling
        Dim MaxNots As Integer                 ' Use to count nots
        Dim NotsCount As Integer               ' Use to count nots
        Dim NotLen As Double                   ' Use to make adj. on large scale probloems


        ' ReDim without Preserve replaces the whole array with MaxTracks + 1 fresh elements, so no
        ' rectangle or Nots array from a previously filled plate survives. The size comes from the
        ' same Track array the loops walk, which keeps Track(X) in range for every X they reach.
        ReDim SinglePlateStruct.PlateCoor.Track(MaxTracks)
        ' Cleared so that nothing left in Trans by an earlier call is carried into this plate's
        ' hand-off.
        SinglePlateStruct.PlateCoor.Trans = Nothing




        ' Every branch below runs inside this Try. An exception not caught by a nested Try ends
        ' the rest of the track loop and skips the hand-off call. The method then goes on to
        ' GC.Collect with PlateCoor only partly filled.
        Try
            ' Only "H" and "V", in either case, select a branch. Any other value falls through
            ' the Select with no track placed and no hand-off.
            Dim Orient As String = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).PlateOrientation
            ' Upper-casing lets "h" and "v" select the same branches as "H" and "V". A Nothing
            ' orientation throws here and is absorbed by the outer Catch, so no tracks are placed.
            Orient = Orient.ToUpper()

            '-------------------------------------------------------------
            ' PURPOSE: DETERMINE THE STARTING POINT BASED ON THE ORIENT-
            '-------------------------------------------------------------
            Select Case Orient
                '------------------------
                ' HORIZONTAL ORIENTATION
                '------------------------------------------------
                ' PURPOSE: Datum, set starting point and start
                ' pos. Scan method, Raster, Fixed.
                '------------------------------------------------
                Case "H"
                    ' ToString turns the stored datum into text for the corner Select below.
                    ' Upper-casing it on the next line lets "bl" match "BL".
                    Dim Datum As String = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).TankDatum.ToString
                    Datum = Datum.ToUpper()
                    ' Read from the same plate. Each datum branch compares it against "Fixed" and
                    ' "Raster", and any other text matches neither.
                    Dim ScanMeth As String = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).ScanMethod.ToString
                    ScanMeth.ToUpper()
                    ' Datum names the corner the layout is anchored to. Only BL, BR, TL and TR
                    ' match. Any other value leaves every track rectangle as the ReDim above
                    ' created it and makes no hand-off call.
                    Select Case Datum
                        ' Horizontal, bottom-left. OverlapPlateBottom is the per-track call, and
                        ' the Fixed scan measures every track and every not from the left edge.
                        Case "BL"

                            '------------------------------------
                            ' BL = SET STARTING POINT AS PER BL
                            '------------------------------------
                            '---------------------------------------------------------
                            ' PURPOSE: START DRAWING AT THE PLATE DIMENSIONS
                            ' RIGHT FLOOR CORNER, PROCEED AS PER GRID NUMBER/LETTERS.
                            '----------------------------------------------------------
                            Dim Left As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Left)
                            ' Plate bounds are rounded to whole units with CInt, which rounds
                            ' halves to even: 100.5 becomes 100 and 101.5 becomes 102. Every
                            ' rectangle below is offset from these integer edges.
                            Dim Bottom As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Bottom)
                            Dim Right As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Right)
                            Dim TopY As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Top)
                            Dim TrWidth As Integer       ' Track width
                            ' Thickness of one track along Y. Example: TrGroup 4 and Scale 2 give
                            ' 8, so 12 tracks of 8 add up to 96. The same value becomes each not's
                            ' height and is passed to OverlapPlateBottom and to the hand-off.
                            Dim TrackWidth = TrGroup * SinglePlateStruct.PlateCoor.Scale

                            ' Only "Fixed" and "Raster" select a loop. Any other text skips
                            ' straight to the hand-off, which then receives track rectangles that
                            ' were never filled.
                            Select Case ScanMeth
                                ' Fixed: every track in this branch is anchored at Left. Each
                                ' not's X is its Start measured from Left, so all tracks read in
                                ' the same direction.
                                Case "Fixed"
                                    '-------------------
                                    ' FIXED SCAN METHOD
                                    '-------------------
                                    For x = 0 To MaxTracks ' DRAW TRACKS 
                                        '----------------------------------------------------------------
                                        ' NOTE: 0 SET SAME AS LOWER WHICH IS USED TO ADJUST IN THE RASTER.
                                        '-----------------------------------------------------------------
                                        Try
                                            ' Entry 0 of NotsArr is never drawn, because the nots
                                            ' loop starts at 1. Its span, Ends - Start, is read
                                            ' only to trim the track. Example: Start 0 and Ends 5
                                            ' give a trim of 5 plate units.
                                            Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(x).NotsArr(0).Ends
                                            Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(x).NotsArr(0).Start
                                            length = Ends - Start
                                        Catch ex As Exception
                                            ' Any failure reading entry 0, such as NotsArr being
                                            ' Nothing or empty, lands here and zeroes all three
                                            ' values. The track is then drawn at full length with
                                            ' no trim.
                                            Ends = 0
                                            Start = 0
                                            length = 0
                                        End Try
                                        ' The trim in screen units. Example: a length of 5 at
                                        ' Scale 2 gives 10, so with Left 100 the track begins at
                                        ' 110.
                                        Dim AdjNot As Double = (length * SinglePlateStruct.PlateCoor.Scale)
                                        ' Full scaled track length, rounded by CInt. Example:
                                        ' Length 150 at Scale 2 gives 300, and Length 10.25 at
                                        ' Scale 1 gives 10.
                                        Dim TrLength = CInt(TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(x).Length * SinglePlateStruct.PlateCoor.Scale)   ' Use to adjust raster
                                        ' Anchored at Left and shifted right by the trim, so the
                                        ' trimmed part is at the left end. With Left 100 and
                                        ' AdjNot 10, X is 110.
                                        SinglePlateStruct.PlateCoor.Track(x).Rect.X = Left + AdjNot
                                        Dim BottomAdj2 = CInt(Bottom - ((x + 1) * TrackWidth))

                                        ' Receives the 1-based Row and Plate, the whole PlateCoor,
                                        ' the track index and the plate's top and bottom edges.
                                        ' This branch never writes Track(x).Rect.Y itself, so the
                                        ' nots below copy whatever Y is in place after this call.
                                        OverlapPlateBottom(Row, Plate, SinglePlateStruct.PlateCoor, x, TopY, Bottom, TrackWidth, SinglePlateStruct.PlateCoor.Scale, False)

                                        ' The track ends at Left + TrLength. With X 110 and a
                                        ' width of 300 - 10 = 290, it spans 110 to 400. A trim
                                        ' larger than TrLength gives a negative width.
                                        SinglePlateStruct.PlateCoor.Track(x).Rect.Width = TrLength - AdjNot
                                        ' Height is the thickness computed before the loop, so
                                        ' every track in this branch has the same height.
                                        SinglePlateStruct.PlateCoor.Track(x).Rect.Height = TrackWidth
                                        Try

                                            ' Highest not index. An empty NotsArr gives -1, which
                                            ' makes the ReDim below an empty array and runs the
                                            ' inner loop zero times.
                                            NotsCount = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(x).NotsArr.Length - 1
                                        Catch ex As Exception
                                            ' A Nothing NotsArr throws on Length. Continue For
                                            ' keeps the track rectangle already set and leaves
                                            ' this track's Nots unsized.
                                            Continue For
                                        End Try
                                        ' Sizes Nots to match NotsArr index for index, so Nots(n),
                                        ' when filled, describes NotsArr(n). The Track array was
                                        ' just recreated, so Preserve has no earlier content to
                                        ' keep. Slot 0 and any slot the filter skips keep a
                                        ' default rectangle.
                                        ReDim Preserve SinglePlateStruct.PlateCoor.Track(x).Nots(NotsCount)
                                        ' Starts at 1 because entry 0 is the trim entry read
                                        ' above, not a drawn not.
                                        For n = 1 To NotsCount     ' Adj nots
                                            ' TrackNumber is 1-based, so index x matches number x
                                            ' + 1. For example, on track index 2 only entries with
                                            ' TrackNumber 3 are placed. Entries tagged for another
                                            ' track keep default rectangles.
                                            If TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(x).NotsArr(n).TrackNumber = x + 1 Then
                                                '----------------------------------------------------
                                                ' GET THE NOTS VALUES AND SCALE THEM FOR DRAWING
                                                'The begening finds and sets the coordinates of a 
                                                'Fixed scan. Which doesn't exceed the plate edge 
                                                'or start and end gradually at the edges ie. diagal
                                                'third angle raster. 
                                                'Nots within the dead zone (overlap) are deleted
                                                'for fixed also. Overlapping plates only.
                                                '--------------------------------------------------
                                                Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(x).NotsArr(n).Ends
                                                Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(x).NotsArr(n).Start

                                                '---------------------------
                                                ' SET THE NOTS COORDINATES
                                                '---------------------------
                                                length = Ends - Start  ' SET THE LENGTH WHICH IS ALSO ##.ENTRYFLAG =1
                                                ' Width is the not's span along the track. Example:
                                                ' Start 20 and Ends 35 at Scale 2 give 30. An Ends
                                                ' below Start gives a negative width.
                                                SinglePlateStruct.PlateCoor.Track(x).Nots(n).Rect.Width =
                                                    CSng(length * SinglePlateStruct.PlateCoor.Scale)
                                                ' The not has the track's height, so it fills the
                                                ' track's full thickness.
                                                SinglePlateStruct.PlateCoor.Track(x).Nots(n).Rect.Height = CSng(TrackWidth)
                                                ' Measured from the plate's left edge, not from the
                                                ' trimmed track start. With Left 100 and Start 20 at
                                                ' Scale 2, X is 140, so the not covers 140 to 170.
                                                SinglePlateStruct.PlateCoor.Track(x).Nots(n).Rect.X = Left + (Start * SinglePlateStruct.PlateCoor.Scale)
                                                ' Copied after OverlapPlateBottom has run for this
                                                ' track, so the not shares the track's row position.
                                                SinglePlateStruct.PlateCoor.Track(x).Nots(n).Rect.Y = SinglePlateStruct.PlateCoor.Track(x).Rect.Y
                                            End If
                                        Next n
                                    Next x
                                ' Raster on a horizontal BL plate alternates direction. Even
                                ' indexes are laid out like Fixed, from Left. Odd indexes are
                                ' mirrored, so both the track and its nots are measured from
                                ' Right.
                                Case "Raster"
                                    '---------------------
                                    ' RASTER SCAN METHOD
                                    '---------------------
                                    For X = 0 To MaxTracks ' DRAW TRACKS 
                                        '--------------------------------------------------------
                                        ' NOTE: 0 SET SAME AS UPPER WHICH IS USED TO ADJUST THE
                                        '       RASTER.
                                        '---------------------------------------------------------
                                        Try
                                            ' The same trim entry as in Fixed. It is read before
                                            ' the odd/even split, so both halves use it.
                                            Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Ends
                                            Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Start
                                            length = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            length = 0
                                        End Try
                                        ' On even tracks this shifts X and shortens the width. On
                                        ' odd tracks it only shortens the width, which puts the
                                        ' trim at the right end.
                                        Dim AdjNot As Double = (length * SinglePlateStruct.PlateCoor.Scale)
                                        ' Example: Length 180 at Scale 1.5 gives 270.
                                        Dim TrLength = CInt(TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).Length * SinglePlateStruct.PlateCoor.Scale)    ' Use to adjust raster
                                        '-------------------------------------------------------------
                                        'NOTE: Because of the piping, & nots start higher (+) at the
                                        'bottom.
                                        '-------------------------------------------------------------
                                        If IEEERemainder(Convert.ToDouble(X), 2) <> 0 Then
                                            ' IEEERemainder(X, 2) is 0 for even X and +1 or -1 for
                                            ' odd X (1 gives 1, 3 gives -1), so this block handles
                                            ' odd indexes. The track's far end is placed on Right:
                                            ' with Right 500 and TrLength 270, X is 230.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.X = Right - TrLength

                                            Dim BottomAdj = CInt(Bottom - ((X + 1) * TrackWidth))

                                            ' Called for odd tracks with the same arguments as for
                                            ' even ones. Y again comes only from whatever this
                                            ' call leaves in place.
                                            OverlapPlateBottom(Row, Plate, SinglePlateStruct.PlateCoor, X, TopY, Bottom, TrackWidth, SinglePlateStruct.PlateCoor.Scale, False)

                                            ' The trim comes off the width but not off X, so the
                                            ' track spans Right - TrLength to Right - AdjNot. For
                                            ' example, it spans 230 to 485 when AdjNot is 15.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Width = TrLength - AdjNot
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Height = TrackWidth
                                            Try

                                                ' Counts this track's entries. A Nothing NotsArr
                                                ' throws, and the Catch moves on to the next track.
                                                NotsCount = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ' One Nots slot per NotsArr entry, with shared
                                            ' indexes, so the filter below can write Nots(N)
                                            ' directly.
                                            ReDim Preserve SinglePlateStruct.PlateCoor.Track(X).Nots(NotsCount)
                                            ' Only in this odd-track loop is each not wrapped in
                                            ' its own Try. Here a failing entry is skipped and the
                                            ' loop moves on. Elsewhere such an exception reaches
                                            ' the outer Catch and ends the whole placement.
                                            For N = 1 To NotsCount     ' Adj nots
                                                Try
                                                    ' Only entries numbered for this track are placed:
                                                    ' index X matches number X + 1.
                                                    If TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).TrackNumber = X + 1 Then
                                                        Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Ends
                                                        Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Start
                                                        '---------------------------
                                                        ' SET THE NOTS COORDINATES
                                                        '---------------------------
                                                        length = Ends - Start  ' SET THE LENGTH WHICH IS ALSO ##.ENTRYFLAG =1
                                                        ' Span along the track in screen units. Example:
                                                        ' Start 20 and Ends 30 at Scale 1.5 give 15.
                                                        SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Width =
                                                            CSng(length * SinglePlateStruct.PlateCoor.Scale)
                                                        SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Height = CSng(TrackWidth)
                                                        ' Mirrored placement: the not's far end, Ends, is
                                                        ' measured back from Right. With Right 500, Ends 30
                                                        ' and Scale 1.5, X is 455 and the not covers 455 to
                                                        ' 470, which is Start 20 measured from Right.
                                                        SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.X = Right - (Ends * SinglePlateStruct.PlateCoor.Scale)
                                                        ' Shares the track's row position, taken after the
                                                        ' Overlap call for this index.
                                                        SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Y = SinglePlateStruct.PlateCoor.Track(X).Rect.Y
                                                    End If
                                                Catch ex As Exception

                                                End Try
                                            Next N
                                        Else
                                            'NOTE: Because of the piping, & nots start higher (+) at the
                                            'bottom.
                                            '-------------------------------------------------------------
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.X = Left + AdjNot
                                            Dim BottomAdj2 = CInt(Bottom - ((X + 1) * TrackWidth))
                                            ' Even indexes, including 0, take the Fixed layout:
                                            ' anchored at Left and shifted by the trim. This
                                            ' Overlap call gets the same arguments as on odd
                                            ' tracks.
                                            OverlapPlateBottom(Row, Plate, SinglePlateStruct.PlateCoor, X, TopY, Bottom, TrackWidth, SinglePlateStruct.PlateCoor.Scale, False)
                                            ' Example: Left 100, AdjNot 15 and TrLength 270 give X
                                            ' 115 and width 255, ending at 370, which is Left +
                                            ' TrLength.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Width = TrLength - AdjNot
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Height = TrackWidth
                                            Try

                                                ' Counts entries for the even track. A Nothing
                                                ' NotsArr jumps to the next X through the Catch.
                                                NotsCount = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ' Matches Nots to NotsArr size so the indexes line up.
                                            ReDim Preserve SinglePlateStruct.PlateCoor.Track(X).Nots(NotsCount)
                                            For N = 1 To NotsCount     ' Adj nots
                                                ' Here a bad entry is not caught locally, so an
                                                ' exception reaches the outer Catch.
                                                If TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).TrackNumber = X + 1 Then
                                                    '----------------------------------------------------
                                                    ' GET THE NOTS VALUES AND SCALE THEM FOR DRAWING
                                                    '----------------------------------------------------
                                                    Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Ends
                                                    Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Start
                                                    '---------------------------
                                                    ' SET THE NOTS COORDINATES
                                                    '---------------------------
                                                    length = Ends - Start  ' SET THE LENGTH WHICH IS ALSO ##.ENTRYFLAG =1
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Width =
                                                        CSng(length * SinglePlateStruct.PlateCoor.Scale)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Height = CSng(TrackWidth)
                                                    ' Left-based, as in Fixed: Start 20 at Scale 1.5
                                                    ' puts X at Left + 30.
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.X = Left + (Start * SinglePlateStruct.PlateCoor.Scale)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Y = SinglePlateStruct.PlateCoor.Track(X).Rect.Y
                                                End If
                                            Next N
                                        End If
                                    Next X
                            End Select
                            '-------------------------------------------------------------
                            ' PURPOSE: DRAW THE TRANSDUCER BOXES AND THE DEFECTS DEFINED
                            ' AS PER THE CODE PRESET IN FloorMap.MAIN().            
                            '-------------------------------------------------------------
                            SecondaryFillTransDefects(Row, Plate, Left, Right, TopY, Bottom, TrackWidth, Datum)

                        ' Horizontal, bottom-right: the mirror of BL. Fixed tracks and nots are
                        ' measured from Right, and the Raster alternation is reversed, so odd
                        ' tracks take the left-based layout.
                        Case "BR"
                            '------------------------------------
                            ' SET STARTING POINT AS PER BR
                            '------------------------------------
                            '----------------------------------------------------
                            ' PURPOSE: START DRAWING AT THE RIGHT FLOOR CORNER,
                            ' PROCEED AS PER GRID NUMBER/LETTERS.
                            '----------------------------------------------------
                            Dim Left As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Left)
                            Dim Bottom As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Bottom)
                            Dim Right As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Right)
                            Dim TopY As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Top)
                            ' Same product as in BL. For example, TrGroup 3 at Scale 2 gives 6 per
                            ' track.
                            Dim TrackWidth = TrGroup * SinglePlateStruct.PlateCoor.Scale

                            ' Matches "Fixed" or "Raster" only. Other text leaves the tracks
                            ' unfilled and goes on to the hand-off.
                            Select Case ScanMeth
                                ' Fixed BR: every track is right-aligned, and every not is
                                ' measured back from Right.
                                Case "Fixed"
                                    '-------------------
                                    ' FIXED SCAN METHOD
                                    '-------------------
                                    For X = 0 To MaxTracks ' DRAW TRACKS 
                                        '-------------------------------------------------------
                                        ' NOTE: 0 SET SAME AS LOWER WHICH IS USED TO ADJUST THE
                                        '       RASTER.
                                        '-------------------------------------------------------
                                        Try
                                            ' Trim entry 0. In this branch its span comes off the
                                            ' right end of each track.
                                            Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Ends
                                            Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Start
                                            length = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            length = 0
                                        End Try
                                        ' Example: a trim span of 4 at Scale 2 gives 8 screen
                                        ' units.
                                        Dim AdjNot As Double = (length * SinglePlateStruct.PlateCoor.Scale)
                                        ' Does the job TrLength does in the BL branch: the full
                                        ' track length, scaled and rounded. Example: Length 120 at
                                        ' Scale 2 gives 240.
                                        Dim WidthBox = CInt(TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).Length * SinglePlateStruct.PlateCoor.Scale)
                                        ' Here Width and Height are written before X and before
                                        ' OverlapPlateBottom, unlike the BL branch. Anything
                                        ' OverlapPlateBottom writes to Width or Height therefore
                                        ' stays, while in BL the later assignments overwrite it.
                                        SinglePlateStruct.PlateCoor.Track(X).Rect.Width = WidthBox - AdjNot
                                        SinglePlateStruct.PlateCoor.Track(X).Rect.Height = TrackWidth
                                        ' Right-aligned: with Right 500 and WidthBox 240, X is
                                        ' 260. With a trim of 8, the track spans 260 to 492.
                                        SinglePlateStruct.PlateCoor.Track(X).Rect.X = Right - WidthBox
                                        Dim BottomAdj = CInt(Bottom - ((X + 1) * TrackWidth))

                                        ' The row position of this track is left to this call, and
                                        ' the nots below copy it.
                                        OverlapPlateBottom(Row, Plate, SinglePlateStruct.PlateCoor, X, TopY, Bottom, TrackWidth, SinglePlateStruct.PlateCoor.Scale, False)

                                        Try

                                            ' Highest entry index for this track. An empty NotsArr
                                            ' gives -1 and no nots.
                                            NotsCount = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr.Length - 1
                                        Catch ex As Exception
                                            ' Moves on without nots when NotsArr is Nothing. The
                                            ' track rectangle above is kept.
                                            Continue For
                                        End Try
                                        ' Gives Nots the same index range as NotsArr.
                                        ReDim Preserve SinglePlateStruct.PlateCoor.Track(X).Nots(NotsCount)
                                        ' Skips entry 0, which only supplied the trim.
                                        For N = 1 To NotsCount     ' Adj nots
                                            ' Keeps only entries whose 1-based TrackNumber matches
                                            ' this index.
                                            If TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).TrackNumber = X + 1 Then
                                                '----------------------------------------------------
                                                ' GET THE NOTS VALUES AND SCALE THEM FOR DRAWING
                                                '----------------------------------------------------
                                                Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Ends
                                                Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Start
                                                '---------------------------
                                                ' SET THE NOTS COORDINATES
                                                '---------------------------
                                                length = Ends - Start  ' SET THE LENGTH WHICH IS ALSO ##.ENTRYFLAG =1
                                                ' Width along the track. Example: Start 20 and Ends
                                                ' 35 at Scale 2 give 30.
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Width =
                                                    CSng(length * SinglePlateStruct.PlateCoor.Scale)
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Height = CSng(TrackWidth)
                                                ' Right-based not position: with Right 500, Start 20
                                                ' and Ends 35 at Scale 2, X is 430 and the not
                                                ' covers 430 to 460.
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.X = Right - (Ends * SinglePlateStruct.PlateCoor.Scale)
                                                ' Row position taken from the track after
                                                ' OverlapPlateBottom.
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Y = SinglePlateStruct.PlateCoor.Track(X).Rect.Y
                                            End If
                                        Next N
                                    Next X
                                ' Raster BR: odd indexes are left-based and even indexes (from 0)
                                ' are right-based. Track 0 therefore starts from the same side as
                                ' a Fixed BR scan.
                                Case "Raster"
                                    '-------------------------------
                                    ' RASTER SCAN METHOD
                                    '-------------------------------
                                    For X = 0 To MaxTracks ' DRAW TRACKS reset 
                                        '------------------------------------------------------
                                        ' NOTE: 0 SET SAME AS UPPER WHICH IS USED TO ADJUST THE
                                        '       RASTER.
                                        '-------------------------------------------------------
                                        Try
                                            ' Trim entry for this track, read before the odd/even
                                            ' split.
                                            Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Ends
                                            Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Start
                                            length = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            length = 0
                                        End Try
                                        ' Trim in screen units. For example, 6 at Scale 2 gives
                                        ' 12.
                                        Dim AdjNot As Double = (length * SinglePlateStruct.PlateCoor.Scale)
                                        ' Full scaled length for this track, e.g. Length 110 at
                                        ' Scale 2 gives 220.
                                        Dim WidthBox = CInt(TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).Length * SinglePlateStruct.PlateCoor.Scale)
                                        '-------------------------------------------------------------
                                        'NOTE: Because of the piping, & nots start higher (+) at the
                                        'bottom.
                                        '-------------------------------------------------------------
                                        If IEEERemainder(Convert.ToDouble(X), 2) <> 0 Then
                                            ' Odd tracks are left-anchored, with the trim taken
                                            ' off the left end. Left 100 and AdjNot 12 give X 112.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.X = Left + AdjNot
                                            Dim BottomAdj = CInt(Bottom - ((X + 1) * TrackWidth))


                                            ' Same Overlap call as on even tracks. The row
                                            ' position comes from it.
                                            OverlapPlateBottom(Row, Plate, SinglePlateStruct.PlateCoor, X, TopY, Bottom, TrackWidth, SinglePlateStruct.PlateCoor.Scale, False)

                                            ' The span runs from Left + AdjNot to Left + WidthBox,
                                            ' e.g. 112 to 320.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Width = WidthBox - AdjNot
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Height = TrackWidth
                                            Try

                                                ' A Nothing NotsArr sends control to the next track
                                                ' through the Catch.
                                                NotsCount = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ' Lines up Nots indexes with NotsArr.
                                            ReDim Preserve SinglePlateStruct.PlateCoor.Track(X).Nots(NotsCount)
                                            ' Entry 0 is the trim, so drawing starts at 1.
                                            For N = 1 To NotsCount     ' Adj nots
                                                ' Track index X matches TrackNumber X + 1.
                                                If TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).TrackNumber = X + 1 Then
                                                    '----------------------------------------------------
                                                    ' GET THE NOTS VALUES AND SCALE THEM FOR DRAWING
                                                    '----------------------------------------------------
                                                    Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Ends
                                                    Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Start
                                                    '---------------------------
                                                    ' SET THE NOTS COORDINATES
                                                    '---------------------------
                                                    length = Ends - Start  ' SET THE LENGTH WHICH IS ALSO ##.ENTRYFLAG =1
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Width =
                                                        CSng(length * SinglePlateStruct.PlateCoor.Scale)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Height = CSng(TrackWidth)
                                                    ' Left-based: Start 20 at Scale 2 gives Left + 40,
                                                    ' e.g. 140 for Left 100.
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.X = Left + (Start * SinglePlateStruct.PlateCoor.Scale)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Y = SinglePlateStruct.PlateCoor.Track(X).Rect.Y
                                                End If
                                            Next N
                                            '-------------------------------------------------------------
                                            'NOTE: Because of the piping, & nots start higher (+) at the
                                            'bottom.
                                            '-------------------------------------------------------------
                                        Else

                                            ' Even tracks, including 0, repeat the Fixed BR
                                            ' layout, with the far end on Right.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.X = Right - WidthBox
                                            Dim BottomAdj = CInt(Bottom - ((X + 1) * TrackWidth))

                                            ' Supplies the row position for the even track.
                                            OverlapPlateBottom(Row, Plate, SinglePlateStruct.PlateCoor, X, TopY, Bottom, TrackWidth, SinglePlateStruct.PlateCoor.Scale, False)


                                            ' The trim comes off the right end: the track spans
                                            ' Right - WidthBox to Right - AdjNot.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Width = WidthBox - AdjNot
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Height = TrackWidth
                                            Try

                                                ' Missing NotsArr skips to the next track.
                                                NotsCount = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ' Nots sized to NotsArr.
                                            ReDim Preserve SinglePlateStruct.PlateCoor.Track(X).Nots(NotsCount)
                                            For N = 1 To NotsCount     ' Adj nots
                                                ' Only entries tagged X + 1 are placed.
                                                If TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).TrackNumber = X + 1 Then
                                                    '----------------------------------------------------
                                                    ' GET THE NOTS VALUES AND SCALE THEM FOR DRAWING
                                                    '----------------------------------------------------
                                                    Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Ends
                                                    Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Start
                                                    '---------------------------
                                                    ' SET THE NOTS COORDINATES
                                                    '---------------------------
                                                    length = Ends - Start  ' SET THE LENGTH WHICH IS ALSO ##.ENTRYFLAG =1
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Width =
                                                        CSng(length * SinglePlateStruct.PlateCoor.Scale)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Height = CSng(TrackWidth)
                                                    ' Mirrored from Right: Ends 35 at Scale 2 with Right
                                                    ' 500 puts X at 430.
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.X = Right - (Ends * SinglePlateStruct.PlateCoor.Scale)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Y = SinglePlateStruct.PlateCoor.Track(X).Rect.Y
                                                End If
                                            Next N
                                        End If
                                    Next X
                            End Select
                            '-------------------------------------------------------------
                            ' PURPOSE: DRAW THE TRANSDUCER BOXES AND THE DEFECTS DEFINED
                            ' AS PER THE CODE PRESET IN FloorMap.MAIN().            
                            '-------------------------------------------------------------
                            SecondaryFillTransDefects(Row, Plate, Left, Right, TopY, Bottom, TrackWidth, Datum)

                        ' Horizontal, top-left. OverlapPlateTop replaces OverlapPlateBottom, and
                        ' the Fixed tracks read from Left as in BL.
                        Case "TL"
                            '------------------------------------
                            ' SET STARTING POINT AS PER TL
                            '------------------------------------
                            '----------------------------------------------------
                            ' PURPOSE: START DRAWING AT THE RIGHT FLOOR CORNER,
                            ' PROCEED AS PER GRID NUMBER/LETTERS.
                            '----------------------------------------------------
                            Dim TrackWidth = TrGroup * SinglePlateStruct.PlateCoor.Scale
                            ' Bounds are rounded once here. In the Fixed loop below, Left and
                            ' Bottom are read again on each pass.
                            Dim Left As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Left)
                            Dim Bottom As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Bottom)
                            Dim Right As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Right)
                            Dim TopY As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Top)
                            ' Only "Fixed" and "Raster" place tracks. Other text skips straight to
                            ' the hand-off.
                            Select Case ScanMeth
                                ' Fixed TL: left-based tracks and nots, as in Fixed BL, but with
                                ' the top-edge Overlap call.
                                Case "Fixed"
                                    '-------------------
                                    ' FIXED SCAN METHOD
                                    '-------------------
                                    For X = 0 To MaxTracks ' DRAW TRACKS 
                                        '--------------------------------------------------
                                        ' NOTE: 0 SET SAME AS UPPER WHICH IS USED TO ADJ.
                                        '       THE RASTER.
                                        '---------------------------------------------------
                                        Try
                                            ' Trim entry 0 for this track.
                                            Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Ends
                                            Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Start
                                            length = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            length = 0
                                        End Try
                                        ' Example: a trim span of 3 at Scale 4 gives 12.
                                        Dim AdjNot As Double = (length * SinglePlateStruct.PlateCoor.Scale)
                                        ' Example: Length 75 at Scale 4 gives 300.
                                        Dim WidthBox = CInt(TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).Length * SinglePlateStruct.PlateCoor.Scale)
                                        ' Left and Bottom are read again from PlateDimens on each
                                        ' pass, while TopY and Right keep the values read before
                                        ' the loop. The values match unless something changes
                                        ' PlateDimens between passes.
                                        Left = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Left)
                                        Bottom = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Bottom)
                                        ' Anchored at Left and pushed right by the trim. For
                                        ' example, Left 80 and AdjNot 12 give 92.
                                        SinglePlateStruct.PlateCoor.Track(X).Rect.X = Left + AdjNot
                                        Dim TopAdj = CInt(TopY + (X * TrackWidth))


                                        ' Receives TopY, Bottom and the track index. As in the
                                        ' other horizontal branches, Track(X).Rect.Y is not
                                        ' written here, so the nots copy whatever this call
                                        ' leaves.
                                        OverlapPlateTop(Row, Plate, SinglePlateStruct.PlateCoor, X, TopY, Bottom, TrackWidth, SinglePlateStruct.PlateCoor.Scale, False)

                                        ' The span ends at Left + WidthBox, e.g. 92 to 380 for
                                        ' Left 80 and WidthBox 300.
                                        SinglePlateStruct.PlateCoor.Track(X).Rect.Width = WidthBox - AdjNot
                                        SinglePlateStruct.PlateCoor.Track(X).Rect.Height = TrackWidth
                                        Try

                                            ' A Nothing NotsArr throws, and the Catch goes to the
                                            ' next X.
                                            NotsCount = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr.Length - 1
                                        Catch ex As Exception
                                            Continue For
                                        End Try
                                        ' Nots gets NotsArr's index range.
                                        ReDim Preserve SinglePlateStruct.PlateCoor.Track(X).Nots(NotsCount)
                                        ' Entry 0 is skipped because it is the trim.
                                        For N = 1 To NotsCount     ' Adj nots
                                            ' Filters entries by 1-based track number.
                                            If TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).TrackNumber = X + 1 Then
                                                '----------------------------------------------------
                                                ' GET THE NOTS VALUES AND SCALE THEM FOR DRAWING
                                                '----------------------------------------------------
                                                Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Ends
                                                Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Start
                                                '---------------------------
                                                ' SET THE NOTS COORDINATES
                                                '---------------------------
                                                length = Ends - Start  ' SET THE LENGTH WHICH IS ALSO ##.ENTRYFLAG =1
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Width =
                                                    CSng(length * SinglePlateStruct.PlateCoor.Scale)
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Height = CSng(TrackWidth)
                                                ' Left-based: Start 10 at Scale 4 with Left 80 gives
                                                ' X 120.
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.X = Left + (Start * SinglePlateStruct.PlateCoor.Scale)
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Y = SinglePlateStruct.PlateCoor.Track(X).Rect.Y
                                            End If
                                        Next N
                                    Next X
                                ' Raster TL: odd tracks are right-based and even tracks
                                ' left-based. This is the same alternation as Raster BL, but with
                                ' OverlapPlateTop.
                                Case "Raster"
                                    '-------------------------------
                                    ' RASTER SCAN METHOD
                                    '--------------------------
                                    For X = 0 To MaxTracks ' DRAW TRACKS reset 
                                        '---------------------------------------------------
                                        ' NOTE: 0 SET SAME AS UPPER WHICH IS USED TO ADJ.
                                        '       THE RASTER.
                                        '----------------------------------------------------
                                        Try
                                            ' Trim entry for this track.
                                            Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Ends
                                            Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Start
                                            length = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            length = 0
                                        End Try
                                        ' Scaled trim, used differently by the two halves below.
                                        Dim AdjNot As Double = (length * SinglePlateStruct.PlateCoor.Scale)
                                        ' Scaled, rounded full length.
                                        Dim WidthBox = CInt(TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).Length * SinglePlateStruct.PlateCoor.Scale)
                                        '--------------------------------------------------------------------------------
                                        'NOTE: Because scanning started at the right top goes down & around thus starts
                                        '      higher (+) at the top.
                                        '--------------------------------------------------------------------------------
                                        If IEEERemainder(Convert.ToDouble(X), 2) <> 0 Then
                                            ' Odd index: the far end is on Right. For example,
                                            ' Right 640 and WidthBox 300 give X 340.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.X = Right - WidthBox
                                            Dim TopAdj = CInt(TopY + (X * TrackWidth))


                                            ' The row position comes from this call on odd tracks
                                            ' as well.
                                            OverlapPlateTop(Row, Plate, SinglePlateStruct.PlateCoor, X, TopY, Bottom, TrackWidth, SinglePlateStruct.PlateCoor.Scale, False)

                                            ' The trim comes off the right end, so the span is 340
                                            ' to 640 - AdjNot.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Width = WidthBox - AdjNot
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Height = TrackWidth
                                            Try

                                                ' Skips the nots for a track whose NotsArr is
                                                ' Nothing.
                                                NotsCount = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ' Aligns Nots with NotsArr.
                                            ReDim Preserve SinglePlateStruct.PlateCoor.Track(X).Nots(NotsCount)
                                            ' Starts past the trim entry.
                                            For N = 1 To NotsCount     ' Adj nots
                                                ' Places only entries for track number X + 1.
                                                If TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).TrackNumber = X + 1 Then
                                                    '----------------------------------------------------
                                                    ' GET THE NOTS VALUES AND SCALE THEM FOR DRAWING
                                                    '----------------------------------------------------
                                                    Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Ends
                                                    Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Start
                                                    '---------------------------
                                                    ' SET THE NOTS COORDINATES
                                                    '---------------------------
                                                    length = Ends - Start  ' SET THE LENGTH WHICH IS ALSO ##.ENTRYFLAG =1
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Width =
                                                        CSng(length * SinglePlateStruct.PlateCoor.Scale)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Height = CSng(TrackWidth)
                                                    ' Mirrored from Right: Right 640, Ends 40 and Scale
                                                    ' 4 give X 480.
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.X = Right - (Ends * SinglePlateStruct.PlateCoor.Scale)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Y = SinglePlateStruct.PlateCoor.Track(X).Rect.Y
                                                End If
                                            Next N
                                        Else
                                            '--------------------------------------------------------------------------------
                                            'NOTE: Because scanning started at the right top goes down & around thus starts
                                            '      higher (+) at the top.
                                            '--------------------------------------------------------------------------------
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.X = Left + AdjNot
                                            Dim TopAdj = CInt(TopY + (X * TrackWidth))

                                            ' Even indexes, including 0, use the left-based layout
                                            ' set on the line before; this call supplies the row
                                            ' position.
                                            OverlapPlateTop(Row, Plate, SinglePlateStruct.PlateCoor, X, TopY, Bottom, TrackWidth, SinglePlateStruct.PlateCoor.Scale, False)


                                            ' The span runs from Left + AdjNot to Left + WidthBox.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Width = WidthBox - AdjNot
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Height = TrackWidth
                                            Try

                                                ' Missing NotsArr goes to the next track.
                                                NotsCount = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ' Nots sized to NotsArr.
                                            ReDim Preserve SinglePlateStruct.PlateCoor.Track(X).Nots(NotsCount)
                                            For N = 1 To NotsCount     ' Adj nots
                                                ' Entries for other tracks keep default rectangles.
                                                If TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).TrackNumber = X + 1 Then
                                                    '----------------------------------------------------
                                                    ' GET THE NOTS VALUES AND SCALE THEM FOR DRAWING
                                                    '----------------------------------------------------
                                                    Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Ends
                                                    Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Start
                                                    '---------------------------
                                                    ' SET THE NOTS COORDINATES
                                                    '---------------------------
                                                    length = Ends - Start  ' SET THE LENGTH WHICH IS ALSO ##.ENTRYFLAG =1
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Width =
                                                        CSng(length * SinglePlateStruct.PlateCoor.Scale)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Height = CSng(TrackWidth)
                                                    ' Left-based: Left plus Start times Scale.
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.X = Left + (Start * SinglePlateStruct.PlateCoor.Scale)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Y = SinglePlateStruct.PlateCoor.Track(X).Rect.Y
                                                End If
                                            Next N
                                        End If

                                    Next X

                            End Select
                            '-------------------------------------------------------------
                            ' PURPOSE: DRAW THE TRANSDUCER BOXES AND THE DEFECTS DEFINED
                            ' AS PER THE CODE PRESET IN FloorMap.MAIN().            
                            '-------------------------------------------------------------
                            SecondaryFillTransDefects(Row, Plate, Left, Right, TopY, Bottom, TrackWidth, Datum)

                        ' Horizontal, top-right: right-based like BR, but with OverlapPlateTop.
                        Case "TR"
                            '------------------------------------
                            ' SET STARTING POINT AS PER TR
                            '------------------------------------
                            '---------------------------------------------
                            ' PURPOSE: START DRAWING AT THE RIGHT TOP
                            ' PROCEED AS PER GRID NUMBER & LETTER.
                            '---------------------------------------------

                            Dim TrackWidth = TrGroup * SinglePlateStruct.PlateCoor.Scale
                            ' Rounded plate bounds. TrackWidth was computed just above.
                            Dim Left As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Left)
                            Dim Bottom As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Bottom)
                            Dim Right As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Right)
                            Dim TopY As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Top)


                            ' Unmatched scan text places no tracks but still reaches the hand-off.
                            Select Case ScanMeth


                                ' Fixed TR: every track and every not is measured from Right.
                                Case "Fixed"
                                    '-------------------
                                    ' FIXED SCAN METHOD
                                    '-------------------
                                    For X = 0 To MaxTracks 'DRAW TRACKS 
                                        '--------------------------------------------------
                                        ' NOTE: 0 SET SAME AS UPPER WHICH IS USED TO ADJ.
                                        '       THE RASTER.
                                        '---------------------------------------------------
                                        Try
                                            ' Trim entry for this track.
                                            Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Ends
                                            Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Start
                                            length = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            length = 0
                                        End Try
                                        ' Trim in screen units.
                                        Dim AdjNot As Double = (length * SinglePlateStruct.PlateCoor.Scale)
                                        '----------------------------------------------------
                                        'NOTE: Because scanning started at the right top goes 
                                        ' Down & around thus starts higher (+) at the top.
                                        '----------------------------------------------------
                                        Dim WidthBox = CInt(TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).Length * SinglePlateStruct.PlateCoor.Scale)
                                        ' Right-aligned. For example, Right 600 and WidthBox 250
                                        ' give X 350.
                                        SinglePlateStruct.PlateCoor.Track(X).Rect.X = Right - WidthBox
                                        Dim TopAdj = CInt(TopY + (X * TrackWidth))

                                        ' OverlapPlateTop supplies the row position the nots copy.
                                        OverlapPlateTop(Row, Plate, SinglePlateStruct.PlateCoor, X, TopY, Bottom, TrackWidth, SinglePlateStruct.PlateCoor.Scale, False)

                                        ' The span runs from 350 to 600 - AdjNot, so the trim is
                                        ' at the right end.
                                        SinglePlateStruct.PlateCoor.Track(X).Rect.Width = WidthBox - AdjNot
                                        SinglePlateStruct.PlateCoor.Track(X).Rect.Height = TrackWidth
                                        Try

                                            ' A Nothing NotsArr skips to the next track.
                                            NotsCount = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr.Length - 1
                                        Catch ex As Exception
                                            Continue For
                                        End Try
                                        ' Nots index range follows NotsArr.
                                        ReDim Preserve SinglePlateStruct.PlateCoor.Track(X).Nots(NotsCount)
                                        ' Entry 0 is the trim, not a drawn not.
                                        For N = 1 To NotsCount     ' Adj nots
                                            ' Entries whose TrackNumber differs from X + 1 are
                                            ' left alone.
                                            If TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).TrackNumber = X + 1 Then
                                                '----------------------------------------------------
                                                ' GET THE NOTS VALUES AND SCALE THEM FOR DRAWING
                                                '----------------------------------------------------
                                                Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Ends
                                                Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Start
                                                '---------------------------
                                                ' SET THE NOTS COORDINATES
                                                '---------------------------
                                                length = Ends - Start  ' SET THE LENGTH WHICH IS ALSO ##.ENTRYFLAG =1
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Width =
                                                    CSng(length * SinglePlateStruct.PlateCoor.Scale)
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Height = CSng(TrackWidth)
                                                ' Right-based: with Right 600, Ends 50 and Scale 2,
                                                ' X is 500.
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.X = Right - (Ends * SinglePlateStruct.PlateCoor.Scale)
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Y = SinglePlateStruct.PlateCoor.Track(X).Rect.Y
                                            End If
                                        Next N
                                    Next X
                                ' Raster TR: odd tracks are left-based and even tracks
                                ' right-based, mirroring the alternation of Raster TL.
                                Case "Raster"
                                    '---------------------
                                    ' RASTER SCAN METHOD 
                                    '---------------------
                                    For X = 0 To MaxTracks 'DRAW TRACKS
                                        '-------------------------------------------------
                                        ' NOTE: 0 SET SAME AS LOWER WHICH IS USED TO ADJ.
                                        '       THE RASTER.
                                        '----------------------------------------------------
                                        Try
                                            ' Trim entry, read before the split.
                                            Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Ends
                                            Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Start
                                            length = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            length = 0
                                        End Try
                                        ' Scaled trim.
                                        Dim AdjNot As Double = (length * SinglePlateStruct.PlateCoor.Scale)
                                        ' Scaled full length.
                                        Dim WidthBox = CInt(TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).Length * SinglePlateStruct.PlateCoor.Scale)
                                        ' IEEERemainder(X, 2) returns X - 2 * Round(X / 2), with
                                        ' halves rounded to even, so 1 gives 1, 3 gives -1 and any
                                        ' even X gives 0. Comparing with 0 therefore picks odd
                                        ' indexes.
                                        If IEEERemainder(Convert.ToDouble(X), 2) <> 0 Then
                                            '--------------------------------------------------------------------------------
                                            'NOTE: Because scanning started at the right top goes down & around thus starts
                                            '      higher (+) at the top.
                                            '--------------------------------------------------------------------------------
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.X = Left + AdjNot
                                            Dim TopAdj = CInt(TopY + (X * TrackWidth))
                                            ' Gets the same arguments as on even tracks and
                                            ' supplies the row position for the left-based odd
                                            ' track.
                                            OverlapPlateTop(Row, Plate, SinglePlateStruct.PlateCoor,
                                                X, TopY, Bottom, TrackWidth, SinglePlateStruct.PlateCoor.Scale, False)

                                            ' The span runs from Left + AdjNot to Left + WidthBox,
                                            ' so the trim is at the left end.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Width = WidthBox - AdjNot
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Height = TrackWidth
                                            Try

                                                ' A Nothing NotsArr skips to the next X.
                                                NotsCount = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ' Nots sized to NotsArr.
                                            ReDim Preserve SinglePlateStruct.PlateCoor.Track(X).Nots(NotsCount)
                                            ' Skips the trim entry.
                                            For N = 1 To NotsCount     ' Adj nots
                                                ' Places only entries numbered for this track.
                                                If TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).TrackNumber = X + 1 Then
                                                    '----------------------------------------------------
                                                    ' GET THE NOTS VALUES AND SCALE THEM FOR DRAWING
                                                    '----------------------------------------------------
                                                    Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Ends
                                                    Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Start
                                                    '---------------------------
                                                    ' SET THE NOTS COORDINATES
                                                    '---------------------------
                                                    length = Ends - Start  ' SET THE LENGTH WHICH IS ALSO ##.ENTRYFLAG =1
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Width =
                                                        CSng(length * SinglePlateStruct.PlateCoor.Scale)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Height = CSng(TrackWidth)
                                                    ' Left-based: Start 15 at Scale 2 with Left 100
                                                    ' gives X 130.
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.X = Left + (Start * SinglePlateStruct.PlateCoor.Scale)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Y = SinglePlateStruct.PlateCoor.Track(X).Rect.Y
                                                End If
                                            Next N
                                        Else

                                            ' Even indexes, including 0, match Fixed TR: the far
                                            ' end is on Right.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.X = Right - WidthBox
                                            Dim TopAdj = CInt(TopY + (X * TrackWidth))


                                            ' Supplies the row position for the even track.
                                            OverlapPlateTop(Row, Plate, SinglePlateStruct.PlateCoor, X, TopY, Bottom, TrackWidth, SinglePlateStruct.PlateCoor.Scale, False)


                                            ' The trim comes off the right end.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Width = WidthBox - AdjNot
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Height = TrackWidth
                                            Try

                                                ' A Nothing NotsArr skips to the next track.
                                                NotsCount = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ' Index range taken from NotsArr.
                                            ReDim Preserve SinglePlateStruct.PlateCoor.Track(X).Nots(NotsCount)
                                            ' Starts at 1, past the trim entry.
                                            For N = 1 To NotsCount     ' Adj nots
                                                ' Filter on the 1-based track number.
                                                If TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).TrackNumber = X + 1 Then
                                                    '----------------------------------------------------
                                                    ' GET THE NOTS VALUES AND SCALE THEM FOR DRAWING
                                                    '----------------------------------------------------
                                                    Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Ends
                                                    Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Start
                                                    '---------------------------
                                                    ' SET THE NOTS COORDINATES
                                                    '---------------------------
                                                    length = Ends - Start  ' SET THE LENGTH WHICH IS ALSO ##.ENTRYFLAG =1
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Width =
                                                        CSng(length * SinglePlateStruct.PlateCoor.Scale)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Height = CSng(TrackWidth)
                                                    ' Mirrored from Right by Ends.
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.X = Right - (Ends * SinglePlateStruct.PlateCoor.Scale)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Y = SinglePlateStruct.PlateCoor.Track(X).Rect.Y
                                                End If
                                            Next N
                                        End If

                                    Next X
                            End Select
                            '-------------------------------------------------------------
                            ' PURPOSE: DRAW THE TRANSDUCER BOXES AND THE DEFECTS DEFINED
                            ' AS PER THE CODE PRESET IN FloorMap.MAIN().            
                            '-------------------------------------------------------------
                            SecondaryFillTransDefects(Row, Plate, Left, Right, TopY, Bottom, TrackWidth, Datum)
                    End Select
                    '------------------------
                    ' VERTICAL ORIENTATION
                    '------------------------
                Case "V"
                    ' In vertical orientation each track is a column. Its scaled length runs along
                    ' Y, and TrGroup * Scale becomes the rectangle Width. Only the datum strings
                    ' below, in any case, select a branch.
                    Dim Datum As String = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).TankDatum.ToString
                    ' Upper-cased so that "bl" matches "BL" in the vertical Select.
                    Datum = Datum.ToUpper()
                    ' Compared against "Fixed" and "Raster" in each vertical datum branch.
                    Dim ScanMeth As String = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).ScanMethod.ToString
                    ScanMeth.ToUpper()
                    ' The same four corner names as the horizontal branches. Each vertical one
                    ' hands off to SecondaryVerticalTransDefects instead of
                    ' SecondaryFillTransDefects.
                    Select Case Datum
                        ' Vertical, bottom-left. OverlapPlateLeft is the per-column call, and the
                        ' Fixed columns and nots are measured up from Bottom.
                        Case "BL"
                            '------------------------------------
                            ' SET STARTING POINT AS PER BL
                            '------------------------------------
                            '----------------------------------------------------
                            ' PURPOSE: START DRAWING AT THE RIGHT FLOOR CORNER,
                            ' PROCEED AS PER GRID NUMBER/LETTERS.
                            '----------------------------------------------------
                            Dim TrWidth = TrGroup * SinglePlateStruct.PlateCoor.Scale     ' NOW A HEIGHT
                            ' TrWidth is written to each column's Width, its X extent, whatever
                            ' its trailing note says. The bounds read here are rounded to whole
                            ' units.
                            Dim Left As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Left)
                            Dim Bottom As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Bottom)
                            Dim Right As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Right)
                            Dim TopY As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Top)

                            ' Only "Fixed" and "Raster" place columns. Other text goes straight to
                            ' the vertical hand-off.
                            Select Case ScanMeth


                                ' Fixed BL vertical: each column reaches up from Bottom, and each
                                ' not is measured up from Bottom.
                                Case "Fixed"
                                    '-------------------
                                    ' FIXED SCAN METHOD
                                    '-------------------
                                    For X = 0 To MaxTracks ' DRAW TRACKS 
                                        '--------------------------------------------------
                                        ' NOTE: 0 SET SAME AS UPPER WHICH IS USED TO ADJ.
                                        '       THE RASTER.
                                        '---------------------------------------------------
                                        Try
                                            ' Trim entry 0 for this column.
                                            Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Ends
                                            Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Start
                                            length = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            length = 0
                                        End Try
                                        ' Trim in screen units, e.g. 5 at Scale 2 gives 10.
                                        Dim AdjNot As Double = (length * SinglePlateStruct.PlateCoor.Scale)
                                        ' Scaled full column length, e.g. Length 150 at Scale 2
                                        ' gives 300.
                                        Dim TrLength = CInt(TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).Length * SinglePlateStruct.PlateCoor.Scale)    ' Use to adjust raster
                                        Dim LeftAdj = CInt(Left + (X * TrWidth))


                                        ' Receives Left and Right instead of TopY and Bottom. This
                                        ' branch never writes Track(X).Rect.X, so each column's X,
                                        ' and the X its nots copy, is whatever is in place after
                                        ' this call.
                                        OverlapPlateLeft(Row, Plate, SinglePlateStruct.PlateCoor, X, Left, Right, TrWidth, SinglePlateStruct.PlateCoor.Scale, False)

                                        ' The column reaches up from Bottom by its full scaled
                                        ' length. For example, Bottom 450 and TrLength 300 give Y
                                        ' 150.
                                        SinglePlateStruct.PlateCoor.Track(X).Rect.Y = Bottom - TrLength
                                        ' Column width along X is the track thickness.
                                        SinglePlateStruct.PlateCoor.Track(X).Rect.Width = TrWidth
                                        ' Height loses the trim at the bottom end: with AdjNot 10
                                        ' the column spans 150 to 440.
                                        SinglePlateStruct.PlateCoor.Track(X).Rect.Height = TrLength - AdjNot

                                        Try

                                            ' An empty NotsArr gives -1 and no nots.
                                            NotsCount = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr.Length - 1
                                        Catch ex As Exception
                                            ' A Nothing NotsArr keeps the column and moves on.
                                            Continue For
                                        End Try
                                        ' Nots sized to match NotsArr index for index.
                                        ReDim Preserve SinglePlateStruct.PlateCoor.Track(X).Nots(NotsCount)
                                        ' Entry 0 only gave the trim.
                                        For N = 1 To NotsCount     ' Adj nots
                                            ' TrackNumber X + 1 selects this column's entries.
                                            If TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).TrackNumber = X + 1 Then
                                                '----------------------------------------------------
                                                ' GET THE NOTS VALUES AND SCALE THEM FOR DRAWING
                                                '----------------------------------------------------
                                                Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Ends
                                                Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Start
                                                '---------------------------
                                                ' SET THE NOTS COORDINATES
                                                '---------------------------
                                                length = Ends - Start
                                                ' Nots are as wide as their column.
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Width = CSng(TrWidth)
                                                ' Span along the column: Start 20 and Ends 35 at
                                                ' Scale 2 give 30.
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Height = CSng(length * SinglePlateStruct.PlateCoor.Scale)
                                                ' Copied from the column after OverlapPlateLeft ran.
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.X = SinglePlateStruct.PlateCoor.Track(X).Rect.X
                                                ' Measured up from Bottom by Ends. With Bottom 450
                                                ' and Ends 35 at Scale 2, Y is 380 and the not
                                                ' covers 380 to 410, which is Start 20 up from
                                                ' Bottom.
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Y = Bottom - (Ends * SinglePlateStruct.PlateCoor.Scale)
                                            End If
                                        Next N
                                    Next X
                                ' Raster BL vertical: odd columns are measured down from TopY, and
                                ' even columns (from 0) up from Bottom, as in Fixed.
                                Case "Raster"
                                    '-------------------------------
                                    ' RASTER SCAN METHOD
                                    '-------------------------------
                                    For X = 0 To MaxTracks ' DRAW TRACKS reset ## problem
                                        '-------------------------------------------------
                                        ' NOTE: 0 SET SAME AS LOWER WHICH IS USED TO ADJ.
                                        '       THE RASTER.
                                        '---------------------------------------------------
                                        Try
                                            ' Trim entry, read before the odd/even split.
                                            Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Ends
                                            Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Start
                                            length = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            length = 0
                                        End Try
                                        ' Scaled trim.
                                        Dim AdjNot As Double = (length * SinglePlateStruct.PlateCoor.Scale)
                                        ' Recomputed on every pass from the same TrGroup and
                                        ' Scale, so it holds the value set before the loop.
                                        TrWidth = TrGroup * SinglePlateStruct.PlateCoor.Scale
                                        ' Scaled full column length.
                                        Dim TrLength = CInt(TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).Length * SinglePlateStruct.PlateCoor.Scale)    ' Use to adjust raster
                                        '---------------------------------------------------------------------------
                                        'NOTE: Because of the piping, & nots start higher (+) at the top.
                                        '---------------------------------------------------------------------------
                                        If IEEERemainder(Convert.ToDouble(X), 2) <> 0 Then
                                            Dim LeftAdj = CInt(Left + (X * TrWidth))


                                            ' Gives the column its X on odd indexes.
                                            OverlapPlateLeft(Row, Plate, SinglePlateStruct.PlateCoor, X, Left, Right, TrWidth, SinglePlateStruct.PlateCoor.Scale, False)


                                            ' Odd columns start at the top, shifted down by the
                                            ' trim. TopY 50 and AdjNot 10 give Y 60.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Y = TopY + AdjNot
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Width = TrWidth
                                            ' The span runs from 60 to TopY + TrLength, so the
                                            ' trim is at the top end.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Height = TrLength - AdjNot
                                            Try

                                                ' A Nothing NotsArr skips to the next column.
                                                NotsCount = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ' Nots sized to NotsArr.
                                            ReDim Preserve SinglePlateStruct.PlateCoor.Track(X).Nots(NotsCount)
                                            ' Skips the trim entry.
                                            For N = 1 To NotsCount     ' Adj nots
                                                ' Only entries numbered X + 1 are placed. A failure
                                                ' here reaches the outer Catch.
                                                If TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).TrackNumber = X + 1 Then
                                                    Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Ends
                                                    Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Start
                                                    '---------------------------
                                                    ' SET THE NOTS COORDINATES
                                                    '---------------------------
                                                    length = Ends - Start
                                                    ' Not width equals column width.
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Width = CSng(TrWidth)
                                                    ' Span along the column in screen units.
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Height = CSng(length * SinglePlateStruct.PlateCoor.Scale)
                                                    ' X copied from the column.
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.X = SinglePlateStruct.PlateCoor.Track(X).Rect.X
                                                    ' Measured down from TopY by Start. TopY 50, Start
                                                    ' 20 and Scale 2 give Y 90.
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Y = TopY + (Start * SinglePlateStruct.PlateCoor.Scale)
                                                End If
                                            Next N
                                        Else
                                            '---------------------------------------------------------------------------
                                            'NOTE: Because of the piping, & nots start higher (+) at the top.
                                            '---------------------------------------------------------------------------
                                            Dim LeftAdj = CInt(Left + (X * TrWidth))

                                            ' Supplies the X of the even column.
                                            OverlapPlateLeft(Row, Plate, SinglePlateStruct.PlateCoor, X, Left, Right, TrWidth, SinglePlateStruct.PlateCoor.Scale, False)


                                            ' Even columns, including 0, reach up from Bottom as
                                            ' in Fixed.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Y = Bottom - TrLength
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Width = TrWidth
                                            ' The trim comes off the bottom end.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Height = TrLength - AdjNot
                                            Try

                                                ' Skips columns without a NotsArr.
                                                NotsCount = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ' Aligns Nots with NotsArr.
                                            ReDim Preserve SinglePlateStruct.PlateCoor.Track(X).Nots(NotsCount)
                                            For N = 1 To NotsCount     ' Adj nots
                                                ' Entries for other columns keep default rectangles.
                                                If TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).TrackNumber = X + 1 Then
                                                    '----------------------------------------------------
                                                    ' GET THE NOTS VALUES AND SCALE THEM FOR DRAWING
                                                    '----------------------------------------------------
                                                    Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Ends
                                                    Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Start
                                                    '---------------------------
                                                    ' SET THE NOTS COORDINATES
                                                    '---------------------------
                                                    length = Ends - Start
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Width = CSng(TrWidth)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Height = CSng(length * SinglePlateStruct.PlateCoor.Scale)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.X = SinglePlateStruct.PlateCoor.Track(X).Rect.X
                                                    ' Bottom-based: Bottom minus Ends times Scale.
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Y = Bottom - (Ends * SinglePlateStruct.PlateCoor.Scale)
                                                End If
                                            Next N
                                        End If


                                    Next X
                            End Select
                            '-------------------------------------------------------------
                            ' PURPOSE: DRAW THE TRANSDUCER BOXES AND THE DEFECTS DEFINED
                            ' AS PER THE CODE PRESET IN FloorMap.MAIN().            
                            '-------------------------------------------------------------
                            SecondaryVerticalTransDefects(Row, Plate, Left, Right, TopY, Bottom, TrWidth, Datum)

                        ' Vertical, bottom-right: the same bottom-based Fixed layout and odd/even
                        ' Raster split as vertical BL, but OverlapPlateRight supplies the column
                        ' X.
                        Case "BR"
                            '------------------------------------
                            ' SET STARTING POINT AS PER BR
                            '------------------------------------
                            '-----------------------------------------------------
                            ' PURPOSE: START DRAWING AT THE RIGHT FLOOR CORNER,
                            ' PROCEED AS PER GRID NUMBER/LETTERS.
                            '-----------------------------------------------------
                            Dim TrWidth = TrGroup * SinglePlateStruct.PlateCoor.Scale     ' NOW A HEIGHT
                            ' Rounded plate bounds. TrWidth was computed on the line above.
                            Dim Left As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Left)
                            Dim Bottom As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Bottom)
                            Dim Right As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Right)
                            Dim TopY As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Top)

                            ' Unmatched scan text skips to the vertical hand-off.
                            Select Case ScanMeth
                                ' Fixed BR vertical: columns and nots are measured up from Bottom.
                                Case "Fixed"
                                    '-------------------
                                    ' FIXED SCAN METHOD
                                    '-------------------
                                    For X = 0 To MaxTracks ' DRAW TRACKS 
                                        '-------------------------------------------------
                                        ' NOTE: 0 SET SAME AS LOWER WHICH IS USED TO ADJ.
                                        '       THE RASTER.
                                        '----------------------------------------------------
                                        Try
                                            ' Trim entry for this column.
                                            Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Ends
                                            Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Start
                                            length = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            length = 0
                                        End Try
                                        ' Trim in screen units.
                                        Dim AdjNot As Double = (length * SinglePlateStruct.PlateCoor.Scale)
                                        ' Scaled full length, e.g. Length 100 at Scale 3 gives
                                        ' 300.
                                        Dim TrLength = CInt(TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).Length * SinglePlateStruct.PlateCoor.Scale)    ' Use to adjust raster

                                        Dim RightAdj = CInt(Right - ((X + 1) * TrWidth))


                                        ' Receives Left and Right and the column index. Rect.X is
                                        ' not written in this branch, so the column's X comes from
                                        ' this call.
                                        OverlapPlateRight(Row, Plate, SinglePlateStruct.PlateCoor, X, Left, Right, TrWidth, SinglePlateStruct.PlateCoor.Scale, False)


                                        ' Reaches up from Bottom. For example, Bottom 600 and
                                        ' TrLength 300 give Y 300.
                                        SinglePlateStruct.PlateCoor.Track(X).Rect.Y = Bottom - TrLength
                                        ' Width is the track thickness.
                                        SinglePlateStruct.PlateCoor.Track(X).Rect.Width = TrWidth
                                        ' The trim comes off the bottom end: the column spans 300
                                        ' to 600 - AdjNot.
                                        SinglePlateStruct.PlateCoor.Track(X).Rect.Height = TrLength - AdjNot
                                        Try

                                            ' A Nothing NotsArr skips the nots.
                                            NotsCount = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr.Length - 1
                                        Catch ex As Exception
                                            Continue For
                                        End Try
                                        ' Nots index range follows NotsArr.
                                        ReDim Preserve SinglePlateStruct.PlateCoor.Track(X).Nots(NotsCount)
                                        ' Entry 0 is the trim.
                                        For N = 1 To NotsCount     ' Adj nots
                                            ' Selects entries for this column by 1-based number.
                                            If TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).TrackNumber = X + 1 Then
                                                '----------------------------------------------------
                                                ' GET THE NOTS VALUES AND SCALE THEM FOR DRAWING
                                                '----------------------------------------------------
                                                Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Ends
                                                Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Start
                                                '---------------------------
                                                ' SET THE NOTS COORDINATES
                                                '---------------------------
                                                length = Ends - Start
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Width = CSng(TrWidth)
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Height = CSng(length * SinglePlateStruct.PlateCoor.Scale)
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.X = SinglePlateStruct.PlateCoor.Track(X).Rect.X
                                                ' Bottom-based: Bottom 600, Ends 40 and Scale 3 give
                                                ' Y 480.
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Y = Bottom - (Ends * SinglePlateStruct.PlateCoor.Scale)
                                            End If
                                        Next N
                                    Next X
                                ' Raster BR vertical: odd columns are top-based and even columns
                                ' bottom-based.
                                Case "Raster"
                                    '-------------------------------
                                    ' RASTER SCAN METHOD
                                    '-------------------------------
                                    For X = 0 To MaxTracks ' DRAW TRACKS reset 
                                        '-------------------------------------------------
                                        ' NOTE: 0 SET SAME AS LOWER WHICH IS USED TO ADJ.
                                        '       THE RASTER.
                                        '----------------------------------------------------
                                        Try
                                            ' Trim entry, read before the split.
                                            Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Ends
                                            Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Start
                                            length = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            length = 0
                                        End Try
                                        ' Scaled trim.
                                        Dim AdjNot As Double = (length * SinglePlateStruct.PlateCoor.Scale)
                                        ' Scaled full length.
                                        Dim TrLength = CInt(TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).Length * SinglePlateStruct.PlateCoor.Scale)    ' Use to adjust raster
                                        '---------------------------------------------------------------------------
                                        'NOTE: Because of the piping, & nots start higher (+) at the top.
                                        '---------------------------------------------------------------------------
                                        If IEEERemainder(Convert.ToDouble(X), 2) <> 0 Then

                                            Dim RightAdj = CInt(Right - ((X + 1) * TrWidth))

                                            ' Supplies the X of the odd column.
                                            OverlapPlateRight(Row, Plate, SinglePlateStruct.PlateCoor, X, Left, Right, TrWidth, SinglePlateStruct.PlateCoor.Scale, False)

                                            ' Odd columns start at TopY, pushed down by the trim.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Y = TopY + AdjNot
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Width = TrWidth
                                            ' The span runs from TopY + AdjNot to TopY + TrLength.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Height = TrLength - AdjNot

                                            Try

                                                ' A Nothing NotsArr skips to the next column.
                                                NotsCount = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ' Nots sized to NotsArr.
                                            ReDim Preserve SinglePlateStruct.PlateCoor.Track(X).Nots(NotsCount)
                                            ' Skips the trim entry.
                                            For N = 1 To NotsCount     ' Adj nots
                                                ' Places only entries for this column. An error here
                                                ' is caught only by the outer Catch.
                                                If TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).TrackNumber = X + 1 Then
                                                    Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Ends
                                                    Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Start
                                                    '---------------------------
                                                    ' SET THE NOTS COORDINATES
                                                    '---------------------------
                                                    length = Ends - Start
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Width = CSng(TrWidth)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Height = CSng(length * SinglePlateStruct.PlateCoor.Scale)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.X = SinglePlateStruct.PlateCoor.Track(X).Rect.X
                                                    ' Top-based: TopY plus Start times Scale.
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Y = TopY + (Start * SinglePlateStruct.PlateCoor.Scale)
                                                End If
                                            Next N
                                        Else
                                            Dim RightAdj = CInt(Right - ((X + 1) * TrWidth))

                                            ' Supplies the X of the even column.
                                            OverlapPlateRight(Row, Plate, SinglePlateStruct.PlateCoor, X, Left, Right, TrWidth, SinglePlateStruct.PlateCoor.Scale, False)

                                            ' Even columns, including 0, are bottom-based as in
                                            ' Fixed.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Y = Bottom - TrLength
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Width = TrWidth
                                            ' The trim comes off the bottom end.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Height = TrLength - AdjNot
                                            Try

                                                ' Skips columns without a NotsArr.
                                                NotsCount = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ' Aligns the Nots indexes.
                                            ReDim Preserve SinglePlateStruct.PlateCoor.Track(X).Nots(NotsCount)
                                            For N = 1 To NotsCount     ' Adj nots
                                                ' Filter on TrackNumber X + 1.
                                                If TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).TrackNumber = X + 1 Then
                                                    '----------------------------------------------------
                                                    ' GET THE NOTS VALUES AND SCALE THEM FOR DRAWING
                                                    '----------------------------------------------------
                                                    Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Ends
                                                    Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Start
                                                    '---------------------------
                                                    ' SET THE NOTS COORDINATES
                                                    '---------------------------
                                                    length = Ends - Start
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Width = CSng(TrWidth)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Height = CSng(length * SinglePlateStruct.PlateCoor.Scale)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.X = SinglePlateStruct.PlateCoor.Track(X).Rect.X
                                                    ' Bottom-based, mirroring the odd columns' top-based
                                                    ' nots.
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Y = Bottom - (Ends * SinglePlateStruct.PlateCoor.Scale)
                                                End If
                                            Next N
                                        End If

                                    Next X
                            End Select
                            '-------------------------------------------------------------
                            ' PURPOSE: DRAW THE TRANSDUCER BOXES AND THE DEFECTS DEFINED
                            ' AS PER THE CODE PRESET IN FloorMap.MAIN().            
                            '-------------------------------------------------------------
                            SecondaryVerticalTransDefects(Row, Plate, Left, Right, TopY, Bottom, TrWidth, Datum)

                        ' Vertical, top-left. OverlapPlateLeft runs per column, and the Fixed
                        ' columns and nots are measured down from TopY.
                        Case "TL"
                            '------------------------------------
                            ' SET STARTING POINT AS PER TL
                            '------------------------------------
                            '----------------------------------------------------
                            ' PURPOSE: START DRAWING AT THE RIGHT FLOOR CORNER,
                            ' PROCEED AS PER GRID NUMBER/LETTERS.
                            '----------------------------------------------------
                            Dim TrackWidth = TrGroup * SinglePlateStruct.PlateCoor.Scale
                            ' Rounded plate bounds. TrackWidth, computed above, becomes each
                            ' column's Width.
                            Dim Left As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Left)
                            Dim Bottom As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Bottom)
                            Dim Right As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Right)
                            Dim TopY As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Top)
                            ' Unmatched scan text skips to the vertical hand-off.
                            Select Case ScanMeth
                                ' Fixed TL vertical: every column and not is measured down from
                                ' TopY.
                                Case "Fixed"
                                    '-------------------
                                    ' FIXED SCAN METHOD
                                    '-------------------
                                    For X = 0 To MaxTracks ' DRAW TRACKS 
                                        '-------------------------------------------------
                                        ' NOTE: 0 SET SAME AS LOWER WHICH IS USED TO ADJ.
                                        '       THE RASTER.
                                        '----------------------------------------------------
                                        Try
                                            ' Trim entry for this column.
                                            Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Ends
                                            Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Start
                                            length = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            length = 0
                                        End Try
                                        ' Trim in screen units.
                                        Dim AdjNot As Double = (length * SinglePlateStruct.PlateCoor.Scale)
                                        ' Scaled full length.
                                        Dim TrLength = CInt(TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).Length * SinglePlateStruct.PlateCoor.Scale)    ' Use to adjust raster
                                        Dim Left1 = CInt(Left + (X * TrackWidth))


                                        ' Supplies the column X; this branch does not set it.
                                        OverlapPlateLeft(Row, Plate, SinglePlateStruct.PlateCoor, X, Left, Right, TrackWidth, SinglePlateStruct.PlateCoor.Scale, False)


                                        ' Starts at TopY, pushed down by the trim. For example,
                                        ' TopY 40 and AdjNot 8 give 48.
                                        SinglePlateStruct.PlateCoor.Track(X).Rect.Y = TopY + AdjNot
                                        SinglePlateStruct.PlateCoor.Track(X).Rect.Width = TrackWidth
                                        ' The span runs from 48 to TopY + TrLength, so the trim is
                                        ' at the top.
                                        SinglePlateStruct.PlateCoor.Track(X).Rect.Height = TrLength - AdjNot
                                        Try

                                            ' A Nothing NotsArr skips the nots.
                                            NotsCount = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr.Length - 1
                                        Catch ex As Exception
                                            Continue For
                                        End Try
                                        ' Nots sized to NotsArr.
                                        ReDim Preserve SinglePlateStruct.PlateCoor.Track(X).Nots(NotsCount)
                                        ' Skips the trim entry.
                                        For N = 1 To NotsCount     ' Adj nots
                                            ' Only this column's entries.
                                            If TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).TrackNumber = X + 1 Then
                                                '----------------------------------------------------
                                                ' GET THE NOTS VALUES AND SCALE THEM FOR DRAWING
                                                '----------------------------------------------------
                                                Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Ends
                                                Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Start
                                                '---------------------------
                                                ' SET THE NOTS COORDINATES
                                                '---------------------------
                                                length = Ends - Start
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Width = CSng(TrackWidth)
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Height = CSng(length * SinglePlateStruct.PlateCoor.Scale)
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.X = SinglePlateStruct.PlateCoor.Track(X).Rect.X
                                                ' Top-based: TopY 40, Start 10 and Scale 2 give Y
                                                ' 60.
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Y = TopY + (Start * SinglePlateStruct.PlateCoor.Scale)
                                            End If
                                        Next N
                                    Next X
                                ' Raster TL vertical: odd columns are bottom-based, and even
                                ' columns top-based as in Fixed TL.
                                Case "Raster"
                                    '-------------------------------
                                    ' RASTER SCAN METHOD
                                    '-------------------------------
                                    For X = 0 To MaxTracks ' DRAW TRACKS reset 
                                        '-------------------------------------------------
                                        ' NOTE: 0 SET SAME AS LOWER WHICH IS USED TO ADJ.
                                        '       THE RASTER.
                                        '----------------------------------------------------
                                        Try
                                            ' Trim entry, read before the split.
                                            Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Ends
                                            Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Start
                                            length = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            length = 0
                                        End Try
                                        ' Scaled trim.
                                        Dim AdjNot As Double = (length * SinglePlateStruct.PlateCoor.Scale)
                                        ' Scaled full length.
                                        Dim TrLength = CInt(TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).Length * SinglePlateStruct.PlateCoor.Scale)    ' Use to adjust raster
                                        '---------------------------------------------------------------------------
                                        'NOTE: Because of the piping, & nots start higher (+) at the bottom.
                                        '---------------------------------------------------------------------------
                                        If IEEERemainder(Convert.ToDouble(X), 2) <> 0 Then

                                            Dim Left1 = CInt(Left + (X * TrackWidth))


                                            ' Supplies the X of the odd column.
                                            OverlapPlateLeft(Row, Plate, SinglePlateStruct.PlateCoor, X, Left, Right, TrackWidth, SinglePlateStruct.PlateCoor.Scale, False)


                                            ' Odd columns reach up from Bottom by the full length.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Y = Bottom - TrLength
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Width = TrackWidth
                                            ' The trim comes off the bottom end.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Height = TrLength - AdjNot

                                            Try

                                                ' A Nothing NotsArr skips to the next column.
                                                NotsCount = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ' Nots sized to NotsArr.
                                            ReDim Preserve SinglePlateStruct.PlateCoor.Track(X).Nots(NotsCount)
                                            ' Skips the trim entry.
                                            For N = 1 To NotsCount     ' Adj nots
                                                ' Filter by track number.
                                                If TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).TrackNumber = X + 1 Then
                                                    Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Ends
                                                    Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Start
                                                    '---------------------------
                                                    ' SET THE NOTS COORDINATES
                                                    '---------------------------
                                                    length = Ends - Start
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Width = CSng(TrackWidth)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Height = CSng(length * SinglePlateStruct.PlateCoor.Scale)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.X = SinglePlateStruct.PlateCoor.Track(X).Rect.X
                                                    ' Bottom-based: Bottom minus Ends times Scale.
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Y = Bottom - (Ends * SinglePlateStruct.PlateCoor.Scale)

                                                End If
                                            Next N
                                        Else
                                            '---------------------------------------------------------------------------
                                            'NOTE: Because of the piping, & nots start higher (+) at the bottom.
                                            '---------------------------------------------------------------------------

                                            Dim Left1 = CInt(Left + (X * TrackWidth))

                                            ' Supplies the X of the even column.
                                            OverlapPlateLeft(Row, Plate, SinglePlateStruct.PlateCoor, X, Left, Right, TrackWidth, SinglePlateStruct.PlateCoor.Scale, False)


                                            ' Even columns, including 0, start at TopY plus the
                                            ' trim.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Y = TopY + AdjNot
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Width = TrackWidth
                                            ' The span ends at TopY + TrLength.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Height = TrLength - AdjNot
                                            Try

                                                ' Skips columns without a NotsArr.
                                                NotsCount = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ' Aligns Nots with NotsArr.
                                            ReDim Preserve SinglePlateStruct.PlateCoor.Track(X).Nots(NotsCount)
                                            For N = 1 To NotsCount     ' Adj nots
                                                ' Entries for other columns are left at default.
                                                If TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).TrackNumber = X + 1 Then
                                                    '----------------------------------------------------
                                                    ' GET THE NOTS VALUES AND SCALE THEM FOR DRAWING
                                                    '----------------------------------------------------
                                                    Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Ends
                                                    Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Start
                                                    '---------------------------
                                                    ' SET THE NOTS COORDINATES
                                                    '---------------------------
                                                    length = Ends - Start
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Width = CSng(TrackWidth)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Height = CSng(length * SinglePlateStruct.PlateCoor.Scale)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.X = SinglePlateStruct.PlateCoor.Track(X).Rect.X
                                                    ' Top-based, as in Fixed TL.
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Y = TopY + (Start * SinglePlateStruct.PlateCoor.Scale)
                                                End If
                                            Next N
                                        End If

                                    Next X
                            End Select
                            '-------------------------------------------------------------
                            ' PURPOSE: DRAW THE TRANSDUCER BOXES AND THE DEFECTS DEFINED
                            ' AS PER THE CODE PRESET IN FloorMap.MAIN().            
                            '-------------------------------------------------------------
                            SecondaryVerticalTransDefects(Row, Plate, Left, Right, TopY, Bottom, TrackWidth, Datum)

                        ' Vertical, top-right: top-based like vertical TL, with OverlapPlateRight
                        ' run per column.
                        Case "TR"
                            '------------------------------------
                            ' SET STARTING POINT AS PER TR
                            '------------------------------------
                            '----------------------------------------------------
                            ' PURPOSE: START DRAWING AT THE RIGHT FLOOR CORNER,
                            ' PROCEED AS PER GRID NUMBER/LETTERS.
                            '----------------------------------------------------
                            Dim TrackWidth = TrGroup * SinglePlateStruct.PlateCoor.Scale
                            ' Rounded plate bounds for the TR vertical layout.
                            Dim Left As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Left)
                            Dim Bottom As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Bottom)
                            Dim Right As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Right)
                            Dim TopY As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Top)

                            ' Unmatched scan text skips to the vertical hand-off.
                            Select Case ScanMeth
                                ' Fixed TR vertical: columns and nots are measured down from TopY.
                                Case "Fixed"
                                    '-------------------
                                    ' FIXED SCAN METHOD
                                    '-------------------
                                    For X = 0 To MaxTracks ' DRAW TRACKS 
                                        '-------------------------------------------------
                                        ' NOTE: 0 SET SAME AS LOWER WHICH IS USED TO ADJ.
                                        '       THE RASTER.
                                        '----------------------------------------------------
                                        Try
                                            ' Trim entry for this column.
                                            Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Ends
                                            Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Start
                                            length = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            length = 0
                                        End Try
                                        ' Trim in screen units.
                                        Dim AdjNot As Double = (length * SinglePlateStruct.PlateCoor.Scale)
                                        ' Scaled full length.
                                        Dim TrLength = CInt(TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).Length * SinglePlateStruct.PlateCoor.Scale)    ' Use to adjust raster

                                        Dim RightAdj = CInt(Right - ((X + 1) * TrackWidth))

                                        ' OverlapPlateRight supplies the column X that the nots
                                        ' copy.
                                        OverlapPlateRight(Row, Plate, SinglePlateStruct.PlateCoor, X, Left, Right, TrackWidth, SinglePlateStruct.PlateCoor.Scale, False)

                                        ' Starts at TopY, pushed down by the trim.
                                        SinglePlateStruct.PlateCoor.Track(X).Rect.Y = TopY + AdjNot
                                        SinglePlateStruct.PlateCoor.Track(X).Rect.Width = TrackWidth
                                        ' The span runs from TopY + AdjNot to TopY + TrLength.
                                        SinglePlateStruct.PlateCoor.Track(X).Rect.Height = TrLength - AdjNot
                                        Try

                                            ' A Nothing NotsArr skips the nots.
                                            NotsCount = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr.Length - 1
                                        Catch ex As Exception
                                            Continue For
                                        End Try
                                        ' Nots sized to NotsArr.
                                        ReDim Preserve SinglePlateStruct.PlateCoor.Track(X).Nots(NotsCount)
                                        ' Skips the trim entry.
                                        For N = 1 To NotsCount     ' Adj nots
                                            ' Only entries numbered X + 1.
                                            If TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).TrackNumber = X + 1 Then
                                                '----------------------------------------------------
                                                ' GET THE NOTS VALUES AND SCALE THEM FOR DRAWING
                                                '----------------------------------------------------
                                                Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Ends
                                                Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Start
                                                '---------------------------
                                                ' SET THE NOTS COORDINATES
                                                '---------------------------
                                                length = Ends - Start
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Width = CSng(TrackWidth)
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Height = CSng(length * SinglePlateStruct.PlateCoor.Scale)
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.X = SinglePlateStruct.PlateCoor.Track(X).Rect.X
                                                ' Top-based: TopY plus Start times Scale.
                                                SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Y = TopY + (Start * SinglePlateStruct.PlateCoor.Scale)
                                            End If
                                        Next N
                                    Next X
                                ' Raster TR vertical: odd columns are bottom-based and even
                                ' columns top-based.
                                Case "Raster"
                                    '-------------------------------
                                    ' RASTER SCAN METHOD
                                    '-------------------------------
                                    TrackWidth = TrGroup * SinglePlateStruct.PlateCoor.Scale
                                    For X = 0 To MaxTracks ' DRAW TRACKS 
                                        '-------------------------------------------------
                                        ' NOTE: 0 SET SAME AS LOWER WHICH IS USED TO ADJ.
                                        '       THE RASTER.
                                        '----------------------------------------------------    
                                        Try
                                            ' Trim entry, read before the split.
                                            Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Ends
                                            Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(0).Start
                                            length = Ends - Start
                                        Catch ex As Exception
                                            Ends = 0
                                            Start = 0
                                            length = 0
                                        End Try
                                        ' Scaled trim.
                                        Dim AdjNot As Double = (length * SinglePlateStruct.PlateCoor.Scale)
                                        ' Scaled full length.
                                        Dim TrLength = CInt(TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).Length * SinglePlateStruct.PlateCoor.Scale)    ' Use to adjust raster
                                        '------------------------------------------------------------------------
                                        ' NOTE: Because of the piping, & nots start higher (+) at the bottom.
                                        '------------------------------------------------------------------------
                                        If IEEERemainder(Convert.ToDouble(X), 2) <> 0 Then

                                            Dim RightAdj = CInt(Right - ((X + 1) * TrackWidth))


                                            ' Supplies the X of the odd column.
                                            OverlapPlateRight(Row, Plate, SinglePlateStruct.PlateCoor, X, Left, Right, TrackWidth, SinglePlateStruct.PlateCoor.Scale, False)


                                            ' Odd columns reach up from Bottom. For example,
                                            ' Bottom 500 and TrLength 200 give Y 300.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Y = Bottom - TrLength
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Width = TrackWidth
                                            ' The trim comes off the bottom end: the span is 300
                                            ' to 500 - AdjNot.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Height = TrLength - AdjNot
                                            Try

                                                ' A Nothing NotsArr skips to the next column.
                                                NotsCount = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ' Nots sized to NotsArr.
                                            ReDim Preserve SinglePlateStruct.PlateCoor.Track(X).Nots(NotsCount)
                                            ' Skips the trim entry.
                                            For N = 1 To NotsCount     ' Adj nots
                                                ' Filter by TrackNumber.
                                                If TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).TrackNumber = X + 1 Then
                                                    '----------------------------------------------------
                                                    ' GET THE NOTS VALUES AND SCALE THEM FOR DRAWING
                                                    '----------------------------------------------------
                                                    Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Ends
                                                    Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Start
                                                    '---------------------------
                                                    ' SET THE NOTS COORDINATES
                                                    '---------------------------
                                                    length = Ends - Start
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Width = CSng(TrackWidth)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Height = CSng(length * SinglePlateStruct.PlateCoor.Scale)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.X = SinglePlateStruct.PlateCoor.Track(X).Rect.X
                                                    ' Bottom-based: Bottom 500, Ends 30 and Scale 2 give
                                                    ' Y 440.
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Y = Bottom - (Ends * SinglePlateStruct.PlateCoor.Scale)
                                                End If
                                            Next N
                                        Else
                                            '------------------------------------------------------------------------
                                            ' NOTE: Because of the piping, & nots start higher (+) at the bottom.
                                            '-------------------------------------------------------------------------
                                            Dim RightAdj = CInt(Right - ((X + 1) * TrackWidth))
                                            ' Supplies the X of the even column.
                                            OverlapPlateRight(Row, Plate, SinglePlateStruct.PlateCoor, X, Left, Right, TrackWidth, SinglePlateStruct.PlateCoor.Scale, False)

                                            ' Even columns, including 0, start at TopY plus the
                                            ' trim, as in Fixed TR.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Y = TopY + AdjNot
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Width = TrackWidth
                                            ' The span ends at TopY + TrLength.
                                            SinglePlateStruct.PlateCoor.Track(X).Rect.Height = TrLength - AdjNot
                                            Try

                                                ' Skips columns without a NotsArr.
                                                NotsCount = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ' Aligns Nots with NotsArr.
                                            ReDim Preserve SinglePlateStruct.PlateCoor.Track(X).Nots(NotsCount)
                                            For N = 1 To NotsCount     ' Adj nots
                                                ' Entries for other columns keep default rectangles.
                                                If TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).TrackNumber = X + 1 Then
                                                    '----------------------------------------------------
                                                    ' GET THE NOTS VALUES AND SCALE THEM FOR DRAWING
                                                    '----------------------------------------------------
                                                    Ends = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Ends
                                                    Start = TankData.SecTank.Row(Row - 1).Plates(Plate - 1).Track(X).NotsArr(N).Start
                                                    '---------------------------
                                                    ' SET THE NOTS COORDINATES
                                                    '---------------------------
                                                    length = Ends - Start
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Width = CSng(TrackWidth)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Height = CSng(length * SinglePlateStruct.PlateCoor.Scale)
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.X = SinglePlateStruct.PlateCoor.Track(X).Rect.X
                                                    ' Top-based, matching Fixed TR.
                                                    SinglePlateStruct.PlateCoor.Track(X).Nots(N).Rect.Y = TopY + (Start * SinglePlateStruct.PlateCoor.Scale)
                                                End If
                                            Next N
                                        End If
                                    Next X
                            End Select
                            '-------------------------------------------------------------
                            ' PURPOSE: DRAW THE TRANSDUCER BOXES AND THE DEFECTS DEFINED
                            ' AS PER THE CODE PRESET IN FloorMap.MAIN().            
                            '-------------------------------------------------------------
                            SecondaryVerticalTransDefects(Row, Plate, Left, Right, TopY, Bottom, TrackWidth, Datum)
                    End Select
            End Select

        Catch ex As Exception

        End Try
        ' Forces a garbage collection once the Try has finished or its Catch has absorbed an
        ' exception. It is not reached when one of the steps before the Try throws.
        GC.Collect()
        '-------------------------------------------------------------
        ' PURPOSE: FILL IN THE COORDINATES FOR THE TRACKS 
        ' IN RECTANGLE AREAS DETERMINED FROM PLATE DIM.
        ' AND PLATE WIDTH/NO. OF TRACKS, AND THEN DRAW.
        '------------------------------------------------------------
    End Sub
#End Region

End Class
