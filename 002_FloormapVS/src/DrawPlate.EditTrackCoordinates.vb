' Converts the scan-track layout of one tank plate into pixel rectangles for the plate being
' edited. FillEditPlateTrackCoordinates reads the plate's tracks and their NotsArr entries from
' TankData.Tank. It picks a layout from the plate's orientation (H or V), its datum corner and its
' scan method. It writes one rectangle per track and one hatch rectangle per matching NotsArr
' entry into SinglePlateStruct.EditPlate, scaled by EditPlate.Scale and placed against
' EditPlate.PlateDimens, so both must be set before the call. Each track gets an OverlapPlate
' helper call before its hatch rectangles copy the track's cross-axis position, and the defect
' helper for the orientation runs once after all tracks.
Imports FloormapVS.SinglePlateStruct
Imports FloormapVS.PublicRoutines
Imports FloormapVS.TankData

Partial Public Class DrawPlate
    Inherits FillGraphicData

#Region "Fill Grafic Data"

    ''' <summary>
    ''' Takes zero-based Row and Plate indices into TankData.Tank.Row(...).Plates(...). It fills
    ''' SinglePlateStruct.EditPlate.Track with one entry per data track, each holding a track
    ''' rectangle and a Nots array of hatch rectangles, then calls the defect filler for the
    ''' orientation. Nothing is returned; all results live in EditPlate. The datum corner picks the
    ''' plate edge each track is measured from. The method picks whether every track starts from
    ''' that edge ("Fixed") or the start edge alternates per track ("Raster"). Any exception inside
    ''' the layout is shown in a message box, not rethrown.
    ''' </summary>
    Private Sub FillEditPlateTrackCoordinates(Row As Integer, Plate As Integer)

        Dim Length As Integer
        Dim DefStart As Double, DefEnd As Double
        Dim Pl As New GraphicsData

        ' Captured before SetupTrackAndDefects runs and passed to every Overlap helper. The
        ' rectangle maths in this method reads SinglePlateStruct.EditPlate.Scale afresh on each
        ' use instead of this local.
        Dim Scale As Double = SinglePlateStruct.EditPlate.Scale

        ' Gets the still zero-based Row and Plate, plus the edit plate's defect length, defect
        ' width and scale. Length is read right after this call to size every track across its
        ' axis. DefStart and DefEnd are not read again in this method.
        SetupTrackAndDefects(Row, Plate, Length, DefStart, DefEnd, SinglePlateStruct.EditPlate.DefectLength, SinglePlateStruct.EditPlate.DefectWidth, SinglePlateStruct.EditPlate.Scale)

        ' From here Row and Plate are one-based. Every lookup into TankData.Tank subtracts 1
        ' again. The Overlap helpers and the defect fillers receive the one-based values.
        Row = Row + 1
        Plate = Plate + 1
        ' Thickness of a track across its direction of travel. Horizontal tracks use it as Height
        ' and vertical tracks as Width. Example: Length 25 at Scale 1.5 gives 37.5. It stays a
        ' Double here; horizontal rectangles narrow it with CSng, and the vertical defect call
        ' rounds it with CInt (37.5 becomes 38, since CInt rounds halves to even).
        Dim TrackWidth As Double = Length * SinglePlateStruct.EditPlate.Scale
        ' Upper bound of the plate's track array, so the loops below run Trk from 0 to Tracks. A
        ' plate with an empty track array gives -1, and no loop body runs. This line sits outside
        ' the Try, so an exception raised here reaches the caller instead of the message box.
        Dim Tracks As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track.Length - 1
        ' ReDim without Preserve throws away every rectangle and Nots array from the previous
        ' plate. The new array has exactly one default entry per data track. Entries for tracks
        ' that are skipped keep those defaults.
        ReDim SinglePlateStruct.EditPlate.Track(Tracks)
        ' Trans is cleared before any track is placed. It is left as Nothing for the defect
        ' fillers called at the end of each datum case.
        SinglePlateStruct.EditPlate.Trans = Nothing

        Try
            ' Shared scratch values for every branch. Track_Strt, Track_End and Track_Len first
            ' hold the span of NotsArr(0), used as the track's start offset. They are then
            ' overwritten by each hatch entry, so their values carry nothing from one track to the
            ' next that is not reassigned first.
            Dim LastNot, Nots, Nt_Pls, Nts_Len, Nts_Cnt, Track_Len, Track_End, Track_Strt As Integer

            ' Only "H" and "V" after upper-casing are handled. Any other value leaves every
            ' EditPlate.Track entry at its default and skips the defect call. Reading ToUpper on
            ' this value sits inside the Try, so a missing orientation ends in the message box.
            Dim Orientation As String = TankData.Tank.Row(Row - 1).Plates(Plate - 1).PlateOrientation
            Orientation = Orientation.ToUpper()
            Select Case Orientation
                Case "H" 'Horizontal'***************************************************
                    ' Datum must read "BL", "BR", "TL" or "TR" in any case, and Method must read
                    ' "Fixed" or "Raster", exactly as the Case labels are written. An unmatched
                    ' Datum places no track and skips the defect call.
                    Dim Datum As String = TankData.Tank.Row(Row - 1).Plates(Plate - 1).TankDatum.ToString
                    Datum = Datum.ToUpper()
                    Dim Method As String = TankData.Tank.Row(Row - 1).Plates(Plate - 1).ScanMethod.ToString
                    Method.ToUpper()
                    ' Each Datum case copies PlateDimens into local Left_Pix, Right_Pix, Top_Pix
                    ' and Bottom_Pix. The mapping differs by corner, so the same formula, such as
                    ' edge plus offset, measures from a different physical edge. Each local set is
                    ' scoped to its own Case block.
                    Select Case Datum
                        Case "BL" 'ok 
                            ' For a horizontal plate with datum BL the local names match
                            ' PlateDimens one to one. Tracks are therefore measured from
                            ' PlateDimens.Left, and mirrored tracks from PlateDimens.Right.
                            Dim Left_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Left)
                            Dim Bottom_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Bottom)
                            Dim Right_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Right)
                            Dim Top_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Top)
                            ' An unmatched Method places no track but still falls through to the
                            ' defect call after End Select. Defects are then filled against
                            ' default track entries.
                            Select Case Method
                                Case "Fixed" ' Trefoil FIXED Jump'*************************
                                    ' Fixed layout: every track is placed from PlateDimens.Left in
                                    ' the same direction. The track index only selects which data
                                    ' track and which EditPlate.Track slot are used.
                                    For Trk As Integer = 0 To Tracks
                                        ' NotsArr(0) is not drawn as hatching; its Start-to-Ends
                                        ' span becomes the distance the track rectangle is pushed
                                        ' in from its start edge. A Nothing or empty NotsArr
                                        ' throws here, and the Catch turns that into a zero
                                        ' offset.
                                        Try
                                            Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Ends
                                            Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Start
                                            Track_Len = Track_End - Track_Strt
                                        Catch ex As Exception
                                            ' Assigning Nothing to an Integer stores 0. The track
                                            ' then starts right at the plate edge, and its full
                                            ' scaled length is drawn.
                                            Track_End = Nothing
                                            Track_Strt = Nothing
                                            Track_Len = Nothing
                                        End Try

                                        ' Example: Scale 2, NotsArr(0) Start 10 and Ends 30 give
                                        ' Track_Len 20 and Nts_Len 40. A Track(Trk).Length of 500
                                        ' gives Nts_Cnt 1000. Both go through CInt, which rounds a
                                        ' half to the nearest even integer, so pixel ends can
                                        ' shift by one.
                                        Nts_Len = CInt(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                        Nts_Cnt = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).Length * SinglePlateStruct.EditPlate.Scale)
                                        ' Example: PlateDimens.Left 100 and Nts_Len 40 put the
                                        ' track's left side at 140.
                                        SinglePlateStruct.EditPlate.Track(Trk).Rect.X = Left_Pix + Nts_Len
                                        ' Horizontal tracks never get Rect.Y written in this
                                        ' method. The Y that the hatch rectangles copy below is
                                        ' whatever the track entry holds after this call, so the
                                        ' call must stay ahead of the hatch loop. It receives the
                                        ' one-based Row and Plate, with PlateDimens.Top and
                                        ' PlateDimens.Bottom in that order.
                                        OverlapPlateBottom(Row, Plate, SinglePlateStruct.EditPlate, Trk, Top_Pix, Bottom_Pix, TrackWidth, Scale, False)
                                        ' Width runs from the pushed-in start to the scaled track
                                        ' length. With the numbers above, 1000 - 40 = 960, so the
                                        ' track covers 140 to 1100. A NotsArr(0) span longer than
                                        ' the track gives a negative width.
                                        SinglePlateStruct.EditPlate.Track(Trk).Rect.Width = Nts_Cnt - Nts_Len
                                        SinglePlateStruct.EditPlate.Track(Trk).Rect.Height = CSng(TrackWidth)
                                        'Draw Hatching'**************************
                                        Try
                                            ' Only a Nothing NotsArr throws here. Continue For
                                            ' then skips hatching for this track, but the track
                                            ' rectangle set above stays in place. An empty array
                                            ' gives -1, which the ReDim and loop below handle as
                                            ' "no hatch entries".
                                            LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr.Length - 1
                                        Catch ex As Exception
                                            Continue For
                                        End Try
                                        ' Preserve keeps whatever this slot's Nots array already
                                        ' held. After the ReDim above it holds nothing, so the
                                        ' array starts with default entries. Nots(0) is sized but
                                        ' never written, matching NotsArr(0) being used as the
                                        ' offset.
                                        ReDim Preserve SinglePlateStruct.EditPlate.Track(Trk).Nots(LastNot)
                                        ' Starts at 1 because entry 0 was used as the track
                                        ' offset. With LastNot 0 or -1 the loop body never runs.
                                        For Nots = 1 To LastNot
                                            ' TrackNumber is one-based, so track index 0 accepts
                                            ' entries numbered 1. An entry numbered for another
                                            ' track is skipped, and its Nots slot keeps its
                                            ' default values.
                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).TrackNumber = Trk + 1 Then
                                                Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Ends
                                                Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Start
                                                Track_Len = Track_End - Track_Strt
                                                ' Hatch width is the entry's own span scaled.
                                                ' Example: Start 200 and Ends 260 at Scale 2 give
                                                ' 120.
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Width = CSng(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Height = CSng(TrackWidth)
                                                ' Measured from the same left edge as the track but
                                                ' from the entry's Start, not from the NotsArr(0)
                                                ' offset. Example: 100 + 200 × 2 = 500, so the hatch
                                                ' covers 500 to 620. The sum is not rounded to an
                                                ' integer before CSng, unlike the track's X.
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.X = CSng(Left_Pix + (Track_Strt * SinglePlateStruct.EditPlate.Scale))
                                                ' The hatch sits on the track's own row, so it
                                                ' copies the Y the track holds after the Overlap
                                                ' call.
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Y = SinglePlateStruct.EditPlate.Track(Trk).Rect.Y
                                            End If
                                        Next
                                    Next

                                ' Raster layout: tracks alternate the edge they are measured from.
                                ' Even indices run from PlateDimens.Left exactly as in Fixed, and
                                ' odd indices are mirrored from PlateDimens.Right.
                                Case "Raster" 'TREFOIL'******************************************************
                                    For Trk As Integer = 0 To Tracks
                                        Try
                                            Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Ends
                                            Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Start
                                            Track_Len = Track_End - Track_Strt
                                        Catch ex As Exception
                                            Track_End = Nothing
                                            Track_Strt = Nothing
                                            Track_Len = Nothing
                                        End Try
                                        Nts_Len = CInt(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                        Nts_Cnt = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).Length * SinglePlateStruct.EditPlate.Scale)
                                        'Draws plates from Right to Left and from Left to Right alternetly'***************************
                                        If Math.IEEERemainder(Convert.ToDouble(Trk), 2) <> 0 Then
                                            ' Mirrored start: with PlateDimens.Right 1100 and
                                            ' Nts_Cnt 1000, X is 100. The width of 960 ends the
                                            ' track at 1060, which is Right minus the 40-pixel
                                            ' offset, mirroring the even-track layout.
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.X = Right_Pix - Nts_Cnt
                                            OverlapPlateBottom(Row, Plate, SinglePlateStruct.EditPlate, Trk, Top_Pix, Bottom_Pix, TrackWidth, Scale, False)
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Width = Nts_Cnt - Nts_Len
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Height = CSng(TrackWidth)
                                            'Draw Hatching'**************************
                                            Try
                                                LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try

                                            ReDim Preserve SinglePlateStruct.EditPlate.Track(Trk).Nots(LastNot)
                                            For Nots = 1 To LastNot
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).TrackNumber = Trk + 1 Then
                                                    Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Ends
                                                    Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Start
                                                    Track_Len = Track_End - Track_Strt
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Width = CSng(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Height = CSng(TrackWidth)
                                                    ' Mirror of the even-track hatch: X is Right minus
                                                    ' the entry's scaled Ends. Example: 1100 - 260 × 2 =
                                                    ' 580, and the width of 120 reaches 700, which is
                                                    ' 1100 - 200 × 2.
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.X = CSng(Right_Pix - Track_End * SinglePlateStruct.EditPlate.Scale)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Y = SinglePlateStruct.EditPlate.Track(Trk).Rect.Y
                                                End If
                                            Next

                                        Else

                                            ' Even indices use the same left-edge placement as the
                                            ' Fixed case, so Trk 0 always starts from the datum
                                            ' side.
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.X = Left_Pix + Nts_Len
                                            OverlapPlateBottom(Row, Plate, SinglePlateStruct.EditPlate, Trk, Top_Pix, Bottom_Pix, TrackWidth, Scale, False)
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Width = Nts_Cnt - Nts_Len
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Height = CSng(TrackWidth)
                                            'Draw Hatching'**************************
                                            Try
                                                LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try

                                            ReDim Preserve SinglePlateStruct.EditPlate.Track(Trk).Nots(LastNot)
                                            For Nots = 1 To LastNot
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).TrackNumber = Trk + 1 Then
                                                    Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Ends
                                                    Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Start
                                                    Track_Len = Track_End - Track_Strt
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Width = CSng(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Height = CSng(TrackWidth)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.X = CSng(Left_Pix + (Track_Strt * SinglePlateStruct.EditPlate.Scale))
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Y = SinglePlateStruct.EditPlate.Track(Trk).Rect.Y
                                                End If
                                            Next
                                        End If
                                    Next
                            End Select
                            ' Runs once after all tracks, even when Method matched neither case.
                            ' It receives the one-based Row and Plate, the physical edges in the
                            ' order PlateDimens.Left, Right, Top, Bottom, the unrounded TrackWidth
                            ' and the upper-cased Datum. Every horizontal datum case passes the
                            ' edges in this same physical order.
                            FillEditTransEditDefects(Row, Plate, Left_Pix, Right_Pix, Top_Pix, Bottom_Pix, TrackWidth, Datum)
                            '******************************************************************************************************
                        Case "BR" 'ok  
                            ' For datum BR the horizontal names are swapped: Left_Pix holds
                            ' PlateDimens.Right and Right_Pix holds PlateDimens.Left, with Top_Pix
                            ' and Bottom_Pix likewise swapped. "Left_Pix minus" therefore measures
                            ' leftward from the right edge, and "Right_Pix plus" rightward from
                            ' the left edge.
                            Dim Right_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Left)
                            Dim Top_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Bottom)
                            Dim Left_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Right)
                            Dim Bottom_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Top)

                            Select Case Method
                                ' Fixed layout for BR: every track is measured leftward from
                                ' PlateDimens.Right.
                                Case "Fixed" ' Pancake FIXED Jump'*************************
                                    For Trk As Integer = 0 To Tracks
                                        ' Explicit Nothing check instead of relying on the Catch.
                                        ' The outcome is the same as in the other cases: a Nothing
                                        ' NotsArr gives a zero offset, and the track runs its full
                                        ' scaled length from the edge.
                                        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr Is Nothing Then
                                            Track_End = Nothing
                                            Track_Strt = Nothing
                                            Track_Len = Nothing
                                        Else
                                            Try
                                                Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Ends
                                                Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Start
                                                Track_Len = Track_End - Track_Strt
                                            Catch ex As Exception
                                                Track_End = Nothing
                                                Track_Strt = Nothing
                                                Track_Len = Nothing
                                            End Try
                                        End If
                                        Nts_Len = CInt(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                        Nts_Cnt = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).Length * SinglePlateStruct.EditPlate.Scale)

                                        ' Width and Height are set before X and before the Overlap
                                        ' call here. With the example numbers the width is again
                                        ' 1000 - 40 = 960.
                                        SinglePlateStruct.EditPlate.Track(Trk).Rect.Width = Nts_Cnt - Nts_Len
                                        SinglePlateStruct.EditPlate.Track(Trk).Rect.Height = CSng(TrackWidth)
                                        ' Example: PlateDimens.Right 1100 and Nts_Cnt 1000 give X
                                        ' 100. Adding the width of 960 reaches 1060, which is 40
                                        ' pixels in from the right edge, the datum side.
                                        SinglePlateStruct.EditPlate.Track(Trk).Rect.X = Left_Pix - Nts_Cnt
                                        ' Bottom_Pix and Top_Pix here hold PlateDimens.Top and
                                        ' PlateDimens.Bottom. The helper therefore gets the same
                                        ' physical edges in the same order as in the BL case.
                                        OverlapPlateBottom(Row, Plate, SinglePlateStruct.EditPlate, Trk, Bottom_Pix, Top_Pix, TrackWidth, Scale, False)
                                        'Draw Hatching'**************************
                                        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr IsNot Nothing Then
                                            Try
                                                LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try

                                            ReDim Preserve SinglePlateStruct.EditPlate.Track(Trk).Nots(LastNot)
                                            For Nots = 1 To LastNot
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).TrackNumber = Trk + 1 Then
                                                    Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Ends
                                                    Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Start
                                                    Track_Len = Track_End - Track_Strt
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Width = CSng(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Height = CSng(TrackWidth)
                                                    ' Measured leftward from PlateDimens.Right by the
                                                    ' entry's Ends. Example: 1100 - 260 × 2 = 580, and
                                                    ' the width of 120 reaches 700 = 1100 - 200 × 2.
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.X = CSng(Left_Pix - (Track_End * SinglePlateStruct.EditPlate.Scale))
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Y = SinglePlateStruct.EditPlate.Track(Trk).Rect.Y
                                                End If
                                            Next
                                        End If

                                    Next

                                ' Raster for BR: even indices are measured leftward from
                                ' PlateDimens.Right, and odd indices rightward from
                                ' PlateDimens.Left, the opposite pairing to BL.
                                Case "Raster" 'PANCAKE'***************************************************************************
                                    For Trk As Integer = 0 To Tracks
                                        Try
                                            Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Ends
                                            Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Start
                                            Track_Len = Track_End - Track_Strt
                                        Catch ex As Exception
                                            Track_End = Nothing
                                            Track_Strt = Nothing
                                            Track_Len = Nothing
                                        End Try
                                        Nts_Len = CInt(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                        Nts_Cnt = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).Length * SinglePlateStruct.EditPlate.Scale)

                                        If Math.IEEERemainder(Convert.ToDouble(Trk), 2) <> 0 Then
                                            ' Odd tracks start at PlateDimens.Left plus the
                                            ' offset. Example: 100 + 40 = 140, and the width of
                                            ' 960 reaches 1100.
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.X = Right_Pix + Nts_Len
                                            OverlapPlateBottom(Row, Plate, SinglePlateStruct.EditPlate, Trk, Bottom_Pix, Top_Pix, TrackWidth, Scale, False)
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Width = Nts_Cnt - Nts_Len
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Height = CSng(TrackWidth)
                                            'Draw Hatching'**************************
                                            Try
                                                LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ReDim Preserve SinglePlateStruct.EditPlate.Track(Trk).Nots(LastNot)
                                            For Nots = 1 To LastNot
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).TrackNumber = Trk + 1 Then
                                                    Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Ends
                                                    Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Start
                                                    Track_Len = Track_End - Track_Strt
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Width = CSng(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Height = CSng(TrackWidth)
                                                    ' Measured rightward from PlateDimens.Left, matching
                                                    ' this odd track's direction. Example: 100 + 200 × 2
                                                    ' = 500.
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.X = CSng(Right_Pix + (Track_Strt * SinglePlateStruct.EditPlate.Scale))
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Y = SinglePlateStruct.EditPlate.Track(Trk).Rect.Y
                                                End If
                                            Next
                                        Else 'Mod + 1
                                            ' Same placement as the Fixed BR case, so Trk 0 starts
                                            ' from the right, datum side.
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.X = Left_Pix - Nts_Cnt
                                            OverlapPlateBottom(Row, Plate, SinglePlateStruct.EditPlate, Trk, Bottom_Pix, Top_Pix, TrackWidth, Scale, False)
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Width = Nts_Cnt - Nts_Len
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Height = CSng(TrackWidth)
                                            'Draw Hatching'**************************
                                            Try
                                                LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ReDim Preserve SinglePlateStruct.EditPlate.Track(Trk).Nots(LastNot)
                                            For Nots = 1 To LastNot
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).TrackNumber = Trk + 1 Then
                                                    Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Ends
                                                    Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Start
                                                    Track_Len = Track_End - Track_Strt
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Width = CSng(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Height = CSng(TrackWidth)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.X = CSng(Left_Pix - (Track_End * SinglePlateStruct.EditPlate.Scale))
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Y = SinglePlateStruct.EditPlate.Track(Trk).Rect.Y
                                                End If
                                            Next
                                        End If
                                    Next
                            End Select
                            ' Right_Pix, Left_Pix, Bottom_Pix and Top_Pix in this order are
                            ' PlateDimens.Left, Right, Top and Bottom. The defect filler therefore
                            ' receives the same physical edge order as in every other horizontal
                            ' case; only Datum tells it the corner.
                            FillEditTransEditDefects(Row, Plate, Right_Pix, Left_Pix, Bottom_Pix, Top_Pix, TrackWidth, Datum)
                            '***************************************************************************************************************************
                        Case "TL" 'ok 
                            ' For datum TL the left and right names match PlateDimens, while
                            ' Top_Pix holds PlateDimens.Bottom and Bottom_Pix holds
                            ' PlateDimens.Top. The along-track placement is the same as BL; the
                            ' difference lies in calling OverlapPlateTop instead of
                            ' OverlapPlateBottom.
                            Dim Left_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Left)
                            Dim Top_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Bottom)
                            Dim Right_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Right)
                            Dim Bottom_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Top)
                            Select Case Method
                                ' Fixed TL: every track is measured rightward from
                                ' PlateDimens.Left, with the same numbers as the BL Fixed case.
                                Case "Fixed" ' Trefoil FIXED Jump'*************************
                                    For Trk As Integer = 0 To Tracks
                                        Try
                                            Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Ends
                                            Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Start
                                            Track_Len = Track_End - Track_Strt
                                        Catch ex As Exception
                                            Track_End = Nothing
                                            Track_Strt = Nothing
                                            Track_Len = Nothing
                                        End Try

                                        Nts_Len = CInt(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                        Nts_Cnt = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).Length * SinglePlateStruct.EditPlate.Scale)
                                        Left_Pix = CInt(SinglePlateStruct.EditPlate.PlateDimens.Left)
                                        Top_Pix = CInt(SinglePlateStruct.EditPlate.PlateDimens.Bottom)
                                        SinglePlateStruct.EditPlate.Track(Trk).Rect.X = Left_Pix + Nts_Len
                                        ' OverlapPlateTop receives PlateDimens.Top and
                                        ' PlateDimens.Bottom in that order, through the swapped
                                        ' local names. As with the bottom variant, the track's Y
                                        ' is whatever it holds after this call.
                                        OverlapPlateTop(Row, Plate, SinglePlateStruct.EditPlate, Trk, Bottom_Pix, Top_Pix, TrackWidth, Scale, False)
                                        SinglePlateStruct.EditPlate.Track(Trk).Rect.Width = Nts_Cnt - Nts_Len
                                        SinglePlateStruct.EditPlate.Track(Trk).Rect.Height = CSng(TrackWidth)
                                        'Draw Hatching'**************************
                                        Try
                                            LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr.Length - 1
                                        Catch ex As Exception
                                            Continue For
                                        End Try

                                        ReDim Preserve SinglePlateStruct.EditPlate.Track(Trk).Nots(LastNot)
                                        For Nots = 1 To LastNot
                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).TrackNumber = Trk + 1 Then
                                                Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Ends
                                                Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Start
                                                Track_Len = Track_End - Track_Strt
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Width = CSng(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Height = CSng(TrackWidth)
                                                ' Same hatch placement as BL: Left plus scaled
                                                ' Start, here without brackets. Multiplication binds
                                                ' first, so the result is identical.
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.X = CSng(Left_Pix + Track_Strt * SinglePlateStruct.EditPlate.Scale)
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Y = SinglePlateStruct.EditPlate.Track(Trk).Rect.Y
                                            End If
                                        Next
                                    Next
                                ' Raster TL: even tracks from PlateDimens.Left, odd tracks
                                ' mirrored from PlateDimens.Right, with OverlapPlateTop in both
                                ' branches.
                                Case "Raster" 'TREFOIL'******************************************************
                                    For Trk As Integer = 0 To Tracks
                                        Try
                                            Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Ends
                                            Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Start
                                            Track_Len = Track_End - Track_Strt
                                        Catch ex As Exception
                                            Track_End = Nothing
                                            Track_Strt = Nothing
                                            Track_Len = Nothing
                                        End Try
                                        Nts_Len = CInt(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                        Nts_Cnt = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).Length * SinglePlateStruct.EditPlate.Scale)

                                        If Math.IEEERemainder(Convert.ToDouble(Trk), 2) <> 0 Then
                                            ' Odd TL tracks mirror from the right edge. Example:
                                            ' 1100 - 1000 = 100, spanning to 1060.
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.X = Right_Pix - Nts_Cnt
                                            OverlapPlateTop(Row, Plate, SinglePlateStruct.EditPlate, Trk, Bottom_Pix, Top_Pix, TrackWidth, Scale, False)
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Width = Nts_Cnt - Nts_Len
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Height = CSng(TrackWidth)
                                            'Draw Hatching'**************************
                                            Try
                                                LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try

                                            ReDim Preserve SinglePlateStruct.EditPlate.Track(Trk).Nots(LastNot)
                                            For Nots = 1 To LastNot
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).TrackNumber = Trk + 1 Then
                                                    Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Ends
                                                    Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Start
                                                    Track_Len = Track_End - Track_Strt
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Width = CSng(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Height = CSng(TrackWidth)
                                                    ' Mirrored hatch, Right minus scaled Ends. Example:
                                                    ' 1100 - 520 = 580.
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.X = CSng(Right_Pix - Track_End * SinglePlateStruct.EditPlate.Scale)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Y = SinglePlateStruct.EditPlate.Track(Trk).Rect.Y
                                                End If
                                            Next

                                        Else

                                            ' Even TL tracks start from the left edge at 100 + 40
                                            ' = 140.
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.X = Left_Pix + Nts_Len
                                            OverlapPlateTop(Row, Plate, SinglePlateStruct.EditPlate, Trk, Bottom_Pix, Top_Pix, TrackWidth, Scale, False)
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Width = Nts_Cnt - Nts_Len
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Height = CSng(TrackWidth)
                                            'Draw Hatching'**************************
                                            Try
                                                LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try

                                            ReDim Preserve SinglePlateStruct.EditPlate.Track(Trk).Nots(LastNot)
                                            For Nots = 1 To LastNot
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).TrackNumber = Trk + 1 Then
                                                    Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Ends
                                                    Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Start
                                                    Track_Len = Track_End - Track_Strt
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Width = CSng(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Height = CSng(TrackWidth)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.X = CSng(Left_Pix + Track_Strt * SinglePlateStruct.EditPlate.Scale)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Y = SinglePlateStruct.EditPlate.Track(Trk).Rect.Y
                                                End If
                                            Next
                                        End If
                                    Next
                            End Select

                            ' Left_Pix, Right_Pix, Bottom_Pix and Top_Pix here are
                            ' PlateDimens.Left, Right, Top and Bottom. This is the same physical
                            ' order as the other horizontal datum calls.
                            FillEditTransEditDefects(Row, Plate, Left_Pix, Right_Pix, Bottom_Pix, Top_Pix, TrackWidth, Datum)

                            '******************************************************************************************************
                        Case "TR"
                            ' For datum TR the locals map exactly as in BR: Left_Pix holds
                            ' PlateDimens.Right and Top_Pix holds PlateDimens.Bottom. Tracks are
                            ' therefore measured from the right edge, and the top-side Overlap
                            ' helper is used.
                            Dim Right_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Left)
                            Dim Top_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Bottom)
                            Dim Left_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Right)
                            Dim Bottom_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Top)

                            Select Case Method
                                ' Fixed TR: every track runs leftward from PlateDimens.Right.
                                Case "Fixed" ' Pancake FIXED Jump'*************************
                                    For Trk As Integer = 0 To Tracks
                                        Try
                                            Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Ends
                                            Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Start
                                            Track_Len = Track_End - Track_Strt
                                        Catch ex As Exception
                                            Track_End = Nothing
                                            Track_Strt = Nothing
                                            Track_Len = Nothing
                                        End Try

                                        Nts_Len = CInt(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                        Nts_Cnt = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).Length * SinglePlateStruct.EditPlate.Scale)

                                        ' Example: 1100 - 1000 = 100, with a width of 960 reaching
                                        ' 1060, so the NotsArr(0) offset is left open on the
                                        ' right, datum side.
                                        SinglePlateStruct.EditPlate.Track(Trk).Rect.X = Left_Pix - Nts_Cnt
                                        ' OverlapPlateTop gets PlateDimens.Top then
                                        ' PlateDimens.Bottom, as in every top-datum horizontal
                                        ' call.
                                        OverlapPlateTop(Row, Plate, SinglePlateStruct.EditPlate, Trk, Bottom_Pix, Top_Pix, TrackWidth, Scale, False)
                                        SinglePlateStruct.EditPlate.Track(Trk).Rect.Width = Nts_Cnt - Nts_Len
                                        SinglePlateStruct.EditPlate.Track(Trk).Rect.Height = CSng(TrackWidth)
                                        'Draw Hatching'**************************
                                        Try
                                            LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr.Length - 1
                                        Catch ex As Exception
                                            Continue For
                                        End Try

                                        ReDim Preserve SinglePlateStruct.EditPlate.Track(Trk).Nots(LastNot)
                                        For Nots = 1 To LastNot
                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).TrackNumber = Trk + 1 Then
                                                Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Ends
                                                Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Start
                                                Track_Len = Track_End - Track_Strt
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Width = CSng(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Height = CSng(TrackWidth)
                                                ' Right-edge hatch: 1100 - 260 × 2 = 580 for the
                                                ' example entry.
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.X = CSng(Left_Pix - Track_End * SinglePlateStruct.EditPlate.Scale)
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Y = SinglePlateStruct.EditPlate.Track(Trk).Rect.Y
                                            End If
                                        Next
                                    Next

                                ' Raster TR: even tracks leftward from PlateDimens.Right, odd
                                ' tracks rightward from PlateDimens.Left.
                                Case "Raster" 'PANCAKE'***************************************************************************
                                    For Trk As Integer = 0 To Tracks
                                        Try
                                            Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Ends
                                            Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Start
                                            Track_Len = Track_End - Track_Strt
                                        Catch ex As Exception
                                            Track_End = Nothing
                                            Track_Strt = Nothing
                                            Track_Len = Nothing
                                        End Try
                                        Nts_Len = CInt(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                        Nts_Cnt = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).Length * SinglePlateStruct.EditPlate.Scale)

                                        If Math.IEEERemainder(Convert.ToDouble(Trk), 2) <> 0 Then
                                            ' Odd TR track starts at PlateDimens.Left plus the
                                            ' offset, 100 + 40 = 140.
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.X = Right_Pix + Nts_Len
                                            OverlapPlateTop(Row, Plate, SinglePlateStruct.EditPlate, Trk, Bottom_Pix, Top_Pix, TrackWidth, Scale, False)
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Width = Nts_Cnt - Nts_Len
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Height = CSng(TrackWidth)
                                            'Draw Hatching'**************************
                                            Try
                                                LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try

                                            ReDim Preserve SinglePlateStruct.EditPlate.Track(Trk).Nots(LastNot)
                                            For Nots = 1 To LastNot
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).TrackNumber = Trk + 1 Then
                                                    Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Ends
                                                    Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Start
                                                    Track_Len = Track_End - Track_Strt
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Width = CSng(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Height = CSng(TrackWidth)
                                                    ' Left-edge hatch for the odd track: 100 + 200 × 2 =
                                                    ' 500.
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.X = CSng(Right_Pix + Track_Strt * SinglePlateStruct.EditPlate.Scale)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Y = SinglePlateStruct.EditPlate.Track(Trk).Rect.Y
                                                End If
                                            Next
                                        Else 'Mod + 1

                                            ' Even TR tracks return to the right-edge placement
                                            ' used by Fixed.
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.X = Left_Pix - Nts_Cnt
                                            OverlapPlateTop(Row, Plate, SinglePlateStruct.EditPlate, Trk, Bottom_Pix, Top_Pix, TrackWidth, Scale, False)
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Width = Nts_Cnt - Nts_Len
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Height = CSng(TrackWidth)
                                            'Draw Hatching'**************************
                                            Try
                                                LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try

                                            ReDim Preserve SinglePlateStruct.EditPlate.Track(Trk).Nots(LastNot)
                                            For Nots = 1 To LastNot
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).TrackNumber = Trk + 1 Then
                                                    Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Ends
                                                    Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Start
                                                    Track_Len = Track_End - Track_Strt
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Width = CSng(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Height = CSng(TrackWidth)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.X = CSng(Left_Pix - Track_End * SinglePlateStruct.EditPlate.Scale)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Y = SinglePlateStruct.EditPlate.Track(Trk).Rect.Y
                                                End If
                                            Next
                                        End If
                                    Next
                            End Select

                            ' Same physical edge order, PlateDimens.Left, Right, Top, Bottom, as
                            ' every horizontal defect call.
                            FillEditTransEditDefects(Row, Plate, Right_Pix, Left_Pix, Bottom_Pix, Top_Pix, TrackWidth, Datum)
                            '*******************************************************************************************************************************
                    End Select
                ' Vertical plates turn each track into a column. Width becomes TrackWidth and
                ' Height the along-track extent. X is never written in this method, so hatch
                ' rectangles copy the X the track holds after its OverlapPlateLeft or
                ' OverlapPlateRight call. Datum and Method are read the same way as for horizontal
                ' plates.
                Case "V" 'Vertical'**********************************************
                    Dim Datum As String = TankData.Tank.Row(Row - 1).Plates(Plate - 1).TankDatum.ToString
                    Datum = Datum.ToUpper()
                    Dim Method As String = TankData.Tank.Row(Row - 1).Plates(Plate - 1).ScanMethod.ToString
                    Method.ToUpper()
                    Select Case Datum

                        Case "BL" 'ok  '*************************************************************************************
                            ' For vertical BL the names are rotated a quarter turn: Top_Pix holds
                            ' PlateDimens.Left, Right_Pix PlateDimens.Bottom, Bottom_Pix
                            ' PlateDimens.Right and Left_Pix PlateDimens.Top. "Right_Pix minus"
                            ' thus measures upward from the bottom edge, and "Left_Pix plus"
                            ' downward from the top edge.
                            Dim Top_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Left)
                            Dim Right_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Bottom)
                            Dim Bottom_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Right)
                            Dim Left_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Top)
                            Select Case Method
                                ' Fixed vertical BL: every column is measured upward from
                                ' PlateDimens.Bottom.
                                Case "Fixed" ' Pancake FIXED jump'***************************************************************************************
                                    For Trk As Integer = 0 To Tracks
                                        Try
                                            Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Ends
                                            Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Start
                                            Track_Len = Track_End - Track_Strt
                                        Catch ex As Exception
                                            Track_End = Nothing
                                            Track_Strt = Nothing
                                            Track_Len = Nothing
                                        End Try

                                        Nts_Len = CInt(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                        Nts_Cnt = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).Length * SinglePlateStruct.EditPlate.Scale)
                                        Nt_Pls = CInt(Top_Pix + Trk * TrackWidth)
                                        ' Gets PlateDimens.Left and PlateDimens.Right in that
                                        ' order, through the rotated names. It must run before the
                                        ' hatch loop copies the column's X.
                                        OverlapPlateLeft(Row, Plate, SinglePlateStruct.EditPlate, Trk, Top_Pix, Bottom_Pix, TrackWidth, Scale, False)
                                        ' Example: PlateDimens.Bottom 900, Nts_Cnt 600 and Nts_Len
                                        ' 40 give Y 300. The height below is 560, so the column
                                        ' ends at 860, leaving the 40-pixel offset at the bottom,
                                        ' datum end.
                                        SinglePlateStruct.EditPlate.Track(Trk).Rect.Y = Right_Pix - Nts_Cnt
                                        SinglePlateStruct.EditPlate.Track(Trk).Rect.Width = CSng(TrackWidth)
                                        SinglePlateStruct.EditPlate.Track(Trk).Rect.Height = Nts_Cnt - Nts_Len
                                        'Draw Hatching'*********************************************************************************
                                        Try
                                            LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr.Length - 1
                                        Catch ex As Exception
                                            Continue For
                                        End Try
                                        ReDim Preserve SinglePlateStruct.EditPlate.Track(Trk).Nots(LastNot)
                                        For Nots = 1 To LastNot
                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).TrackNumber = Trk + 1 Then
                                                Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Ends
                                                Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Start
                                                Track_Len = Track_End - Track_Strt
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Width = CSng(TrackWidth)
                                                ' Vertical hatch height is the entry's scaled span.
                                                ' Example: Start 200 and Ends 260 at Scale 2 give
                                                ' 120.
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Height = CSng(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.X = SinglePlateStruct.EditPlate.Track(Trk).Rect.X
                                                ' Upward from the bottom edge by the entry's Ends.
                                                ' Example: 900 - 520 = 380, and the height of 120
                                                ' reaches 500 = 900 - 200 × 2.
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Y = CSng(Right_Pix - (Track_End * SinglePlateStruct.EditPlate.Scale))
                                            End If
                                        Next
                                    Next
                                ' Raster vertical BL: even columns upward from PlateDimens.Bottom,
                                ' odd columns downward from PlateDimens.Top.
                                Case "Raster" 'PANCAKE'*********************************************************
                                    For Trk As Integer = 0 To Tracks
                                        Try
                                            Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Ends
                                            Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Start
                                            Track_Len = Track_End - Track_Strt
                                        Catch ex As Exception
                                            Track_End = Nothing
                                            Track_Strt = Nothing
                                            Track_Len = Nothing
                                        End Try
                                        Nts_Len = CInt(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                        Nts_Cnt = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).Length * SinglePlateStruct.EditPlate.Scale)

                                        If Math.IEEERemainder(Convert.ToDouble(Trk), 2) <> 0 Then
                                            'Vertical Plates plot from Right to Left so calculate
                                            'Vertical Plate and Track Row alternatively from Right to Left and Left to Right
                                            'so as to space the Nots lengths from Top to bottom on alternate Nots.
                                            Nt_Pls = CInt((Top_Pix + (Trk * TrackWidth)))
                                            OverlapPlateLeft(Row, Plate, SinglePlateStruct.EditPlate, Trk, Top_Pix, Bottom_Pix, TrackWidth, Scale, False)
                                            ' Odd column starts at PlateDimens.Top plus the
                                            ' offset. Example: a top edge of 100 gives 140, and
                                            ' the height of 560 reaches 700.
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Y = Left_Pix + Nts_Len
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Width = CSng(TrackWidth)
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Height = Nts_Cnt - Nts_Len
                                            'Draw Hatching'**************************
                                            Try
                                                LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try

                                            ReDim Preserve SinglePlateStruct.EditPlate.Track(Trk).Nots(LastNot)
                                            For Nots = 1 To LastNot
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).TrackNumber = Trk + 1 Then
                                                    Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Ends
                                                    Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Start
                                                    Track_Len = Track_End - Track_Strt
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Width = CSng(TrackWidth)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Height = CSng(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.X = SinglePlateStruct.EditPlate.Track(Trk).Rect.X
                                                    ' Downward from the top edge by the entry's Start.
                                                    ' Example: 100 + 400 = 500, spanning to 620.
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Y = CSng(Left_Pix + Track_Strt * SinglePlateStruct.EditPlate.Scale)
                                                End If
                                            Next

                                        Else

                                            Nt_Pls = CInt((Top_Pix + (Trk * TrackWidth)))
                                            OverlapPlateLeft(Row, Plate, SinglePlateStruct.EditPlate, Trk, Top_Pix, Bottom_Pix, TrackWidth, Scale, False)
                                            ' Even columns use the bottom-edge placement of the
                                            ' Fixed case, so Trk 0 starts at the datum corner.
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Y = Right_Pix - Nts_Cnt
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Width = CSng(TrackWidth)
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Height = Nts_Cnt - Nts_Len
                                            'Draw Hatching'**************************
                                            Try
                                                LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try

                                            ReDim Preserve SinglePlateStruct.EditPlate.Track(Trk).Nots(LastNot)
                                            For Nots = 1 To LastNot
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).TrackNumber = Trk + 1 Then
                                                    Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Ends
                                                    Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Start
                                                    Track_Len = Track_End - Track_Strt
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Width = CSng(TrackWidth)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Height = CSng(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.X = SinglePlateStruct.EditPlate.Track(Trk).Rect.X
                                                    ' Bottom-edge hatch for the even column: 900 - 520 =
                                                    ' 380.
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Y = CSng(Right_Pix - Track_End * SinglePlateStruct.EditPlate.Scale)
                                                End If
                                            Next
                                        End If

                                    Next
                            End Select
                            ' Vertical defect filler. It receives the one-based Row and Plate, the
                            ' physical edges in the order PlateDimens.Left, Right, Top, Bottom
                            ' through the rotated names, TrackWidth rounded by CInt, and the
                            ' datum. Every vertical datum case passes the edges in this same
                            ' order.
                            VerticalEditTransEditDefects(Row, Plate, Top_Pix, Bottom_Pix, Left_Pix, Right_Pix, CInt(TrackWidth), Datum)


                        Case "BR" 'ok
                            ' Vertical BR uses the same swapped mapping as horizontal BR:
                            ' Right_Pix holds PlateDimens.Left, Top_Pix PlateDimens.Bottom,
                            ' Left_Pix PlateDimens.Right and Bottom_Pix PlateDimens.Top.
                            Dim Right_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Left)
                            Dim Top_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Bottom)
                            Dim Left_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Right)
                            Dim Bottom_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Top)

                            Select Case Method
                                ' Fixed vertical BR: every column is measured upward from
                                ' PlateDimens.Bottom, with X set by OverlapPlateRight.
                                Case "Fixed" ' Pancake FIXED Jump'***********************************************************************
                                    For Trk As Integer = 0 To Tracks
                                        Try
                                            Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Ends
                                            Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Start
                                            Track_Len = Track_End - Track_Strt
                                        Catch ex As Exception
                                            Track_End = Nothing
                                            Track_Strt = Nothing
                                            Track_Len = Nothing
                                        End Try

                                        Nts_Len = CInt(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                        Nts_Cnt = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).Length * SinglePlateStruct.EditPlate.Scale)

                                        Nt_Pls = CInt(Left_Pix - (Trk + 1) * TrackWidth)
                                        'Nts plotted on Right to Left on Alternate nots
                                        OverlapPlateRight(Row, Plate, SinglePlateStruct.EditPlate, Trk, Right_Pix, Left_Pix, TrackWidth, Scale, False)
                                        ' OverlapPlateRight, called just before this line,
                                        ' receives PlateDimens.Left then PlateDimens.Right. Y is
                                        ' PlateDimens.Bottom minus the scaled track length;
                                        ' example: 900 - 600 = 300, reaching 860.
                                        SinglePlateStruct.EditPlate.Track(Trk).Rect.Y = Top_Pix - Nts_Cnt
                                        SinglePlateStruct.EditPlate.Track(Trk).Rect.Width = CSng(TrackWidth)
                                        SinglePlateStruct.EditPlate.Track(Trk).Rect.Height = Nts_Cnt - Nts_Len
                                        'Draw Hatching'******************************************************************************
                                        Try
                                            LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr.Length - 1
                                        Catch ex As Exception
                                            Continue For
                                        End Try

                                        ReDim Preserve SinglePlateStruct.EditPlate.Track(Trk).Nots(LastNot)
                                        For Nots = 1 To LastNot
                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).TrackNumber = Trk + 1 Then
                                                Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Ends
                                                Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Start
                                                Track_Len = Track_End - Track_Strt
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Width = CSng(TrackWidth)
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Height = CSng(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.X = SinglePlateStruct.EditPlate.Track(Trk).Rect.X
                                                ' Upward from the bottom edge: 900 - 260 × 2 = 380
                                                ' for the example entry.
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Y = CSng(Top_Pix - Track_End * SinglePlateStruct.EditPlate.Scale)
                                            End If
                                        Next
                                    Next
                                ' Raster vertical BR: even columns from the bottom edge, odd
                                ' columns from the top edge, with OverlapPlateRight in both
                                ' branches.
                                Case "Raster" 'PANCAKE'*****************************************************************************

                                    For Trk As Integer = 0 To Tracks
                                        Try
                                            Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Ends
                                            Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Start
                                            Track_Len = Track_End - Track_Strt
                                        Catch ex As Exception
                                            Track_End = Nothing
                                            Track_Strt = Nothing
                                            Track_Len = Nothing
                                        End Try
                                        Nts_Len = CInt(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                        Nts_Cnt = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).Length * SinglePlateStruct.EditPlate.Scale)


                                        If Math.IEEERemainder(Convert.ToDouble(Trk), 2) <> 0 Then

                                            Nt_Pls = CInt(Left_Pix - (Trk + 1) * TrackWidth)
                                            OverlapPlateRight(Row, Plate, SinglePlateStruct.EditPlate, Trk, Right_Pix, Left_Pix, TrackWidth, Scale, False)
                                            ' Odd column starts at PlateDimens.Top plus the
                                            ' offset, 100 + 40 = 140 in the example.
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Y = Bottom_Pix + Nts_Len
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Width = CSng(TrackWidth)
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Height = Nts_Cnt - Nts_Len
                                            'Draw Hatching'*****************************************************************************
                                            Try
                                                LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try

                                            ReDim Preserve SinglePlateStruct.EditPlate.Track(Trk).Nots(LastNot)
                                            For Nots = 1 To LastNot
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).TrackNumber = Trk + 1 Then
                                                    Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Ends
                                                    Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Start
                                                    Track_Len = Track_End - Track_Strt
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Width = CSng(TrackWidth)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Height = CSng(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.X = SinglePlateStruct.EditPlate.Track(Trk).Rect.X
                                                    ' Top-edge hatch: 100 + 200 × 2 = 500.
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Y = CSng(Bottom_Pix + (Track_Strt * SinglePlateStruct.EditPlate.Scale))
                                                End If
                                            Next
                                        'Mod + 1
                                        Else
                                            Nt_Pls = CInt(Left_Pix - (Trk + 1) * TrackWidth)
                                            OverlapPlateRight(Row, Plate, SinglePlateStruct.EditPlate, Trk, Right_Pix, Left_Pix, TrackWidth, Scale, False)
                                            ' Even columns return to the bottom-edge placement,
                                            ' 900 - 600 = 300.
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Y = Top_Pix - Nts_Cnt
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Width = CSng(TrackWidth)
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Height = Nts_Cnt - Nts_Len
                                            'Draw Hatching'******************************************************************
                                            Try
                                                LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try

                                            ReDim Preserve SinglePlateStruct.EditPlate.Track(Trk).Nots(LastNot)
                                            For Nots = 1 To LastNot
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).TrackNumber = Trk + 1 Then
                                                    Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Ends
                                                    Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Start
                                                    Track_Len = Track_End - Track_Strt
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Width = CSng(TrackWidth)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Height = CSng(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.X = SinglePlateStruct.EditPlate.Track(Trk).Rect.X
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Y = CSng(Top_Pix - Track_End * SinglePlateStruct.EditPlate.Scale)
                                                End If
                                            Next
                                        End If

                                    Next
                            End Select
                            ' Right_Pix, Left_Pix, Bottom_Pix and Top_Pix here are
                            ' PlateDimens.Left, Right, Top and Bottom. This keeps the same
                            ' physical order as the BL vertical call.
                            VerticalEditTransEditDefects(Row, Plate, Right_Pix, Left_Pix, Bottom_Pix, Top_Pix, CInt(TrackWidth), Datum)


                        Case "TL"'Vertical''******************************************************************************************
                            ' Vertical TL uses PlateDimens under their own names, so "Top_Pix
                            ' plus" measures downward from the top edge.
                            Dim Left_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Left)
                            Dim Bottom_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Bottom)
                            Dim Right_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Right)
                            Dim Top_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Top)
                            Select Case Method
                                ' Fixed vertical TL: every column is measured downward from
                                ' PlateDimens.Top.
                                Case "Fixed" ' Pancake FIXED Jump'*********************************************************************
                                    For Trk As Integer = 0 To Tracks
                                        Try
                                            Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Ends
                                            Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Start
                                            Track_Len = Track_End - Track_Strt
                                        Catch ex As Exception
                                            Track_End = Nothing
                                            Track_Strt = Nothing
                                            Track_Len = Nothing
                                        End Try

                                        Nts_Len = CInt(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                        Nts_Cnt = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).Length * SinglePlateStruct.EditPlate.Scale)

                                        Nt_Pls = CInt(Left_Pix + Trk * TrackWidth)
                                        ' OverlapPlateLeft gets PlateDimens.Left then Right, the
                                        ' same physical pair the BL vertical case passes.
                                        OverlapPlateLeft(Row, Plate, SinglePlateStruct.EditPlate, Trk, Left_Pix, Right_Pix, TrackWidth, Scale, False)
                                        ' Example: top edge 100 and offset 40 give Y 140. The
                                        ' height of 560 reaches 700, which equals 100 + 600.
                                        SinglePlateStruct.EditPlate.Track(Trk).Rect.Y = Top_Pix + Nts_Len
                                        SinglePlateStruct.EditPlate.Track(Trk).Rect.Width = CSng(TrackWidth)
                                        SinglePlateStruct.EditPlate.Track(Trk).Rect.Height = Nts_Cnt - Nts_Len
                                        'Draw Hatching'******************************************************************************
                                        Try
                                            LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr.Length - 1
                                        Catch ex As Exception
                                            Continue For
                                        End Try

                                        ReDim Preserve SinglePlateStruct.EditPlate.Track(Trk).Nots(LastNot)
                                        For Nots = 1 To LastNot
                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).TrackNumber = Trk + 1 Then
                                                Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Ends
                                                Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Start
                                                Track_Len = Track_End - Track_Strt
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Width = CSng(TrackWidth)
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Height = CSng(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.X = SinglePlateStruct.EditPlate.Track(Trk).Rect.X
                                                ' Top-edge hatch: 100 + 200 × 2 = 500, spanning 120
                                                ' pixels.
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Y = CSng(Top_Pix + Track_Strt * SinglePlateStruct.EditPlate.Scale)
                                            End If
                                        Next

                                    Next
                                ' Raster vertical TL: even columns downward from the top edge, odd
                                ' columns upward from PlateDimens.Bottom.
                                Case "Raster" 'PANCAKE'*******************************************************************************

                                    For Trk As Integer = 0 To Tracks
                                        Try
                                            Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Ends
                                            Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Start
                                            Track_Len = Track_End - Track_Strt
                                        Catch ex As Exception
                                            Track_End = Nothing
                                            Track_Strt = Nothing
                                            Track_Len = Nothing
                                        End Try
                                        Nts_Len = CInt(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                        Nts_Cnt = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).Length * SinglePlateStruct.EditPlate.Scale)

                                        If Math.IEEERemainder(Convert.ToDouble(Trk), 2) <> 0 Then
                                            Nt_Pls = CInt(Left_Pix + Trk * TrackWidth)
                                            OverlapPlateLeft(Row, Plate, SinglePlateStruct.EditPlate, Trk, Left_Pix, Right_Pix, TrackWidth, Scale, False)
                                            ' Odd column is mirrored from the bottom: 900 - 600 =
                                            ' 300, ending at 860.
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Y = Bottom_Pix - Nts_Cnt
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Width = CSng(TrackWidth)
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Height = Nts_Cnt - Nts_Len
                                            'Draw Hatching'*********************************************************************************************
                                            Try
                                                LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try

                                            ReDim Preserve SinglePlateStruct.EditPlate.Track(Trk).Nots(LastNot)
                                            For Nots = 1 To LastNot
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).TrackNumber = Trk + 1 Then
                                                    Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Ends
                                                    Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Start
                                                    Track_Len = Track_End - Track_Strt
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Width = CSng(TrackWidth)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Height = CSng(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.X = SinglePlateStruct.EditPlate.Track(Trk).Rect.X
                                                    ' Bottom-edge hatch: 900 - 260 × 2 = 380.
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Y = CSng(Bottom_Pix - Track_End * SinglePlateStruct.EditPlate.Scale)
                                                End If
                                            Next
                                            'Mod + 1
                                        Else
                                            Nt_Pls = CInt(Left_Pix + Trk * TrackWidth)
                                            OverlapPlateLeft(Row, Plate, SinglePlateStruct.EditPlate, Trk, Left_Pix, Right_Pix, TrackWidth, Scale, False)
                                            ' Even columns use the Fixed top-edge placement, so
                                            ' Trk 0 starts at the top, datum side.
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Y = Top_Pix + Nts_Len
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Width = CSng(TrackWidth)
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Height = Nts_Cnt - Nts_Len
                                            'Draw Hatching'*********************************************************************************************
                                            Try
                                                LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try

                                            ReDim Preserve SinglePlateStruct.EditPlate.Track(Trk).Nots(LastNot)
                                            For Nots = 1 To LastNot
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).TrackNumber = Trk + 1 Then
                                                    Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Ends
                                                    Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Start
                                                    Track_Len = Track_End - Track_Strt
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Width = CSng(TrackWidth)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Height = CSng(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.X = SinglePlateStruct.EditPlate.Track(Trk).Rect.X
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Y = CSng(Top_Pix + Track_Strt * SinglePlateStruct.EditPlate.Scale)
                                                End If
                                            Next

                                        End If

                                    Next
                            End Select
                            ' Defect call with the natural edge order, PlateDimens.Left, Right,
                            ' Top, Bottom, and TrackWidth rounded by CInt.
                            VerticalEditTransEditDefects(Row, Plate, Left_Pix, Right_Pix, Top_Pix, Bottom_Pix, CInt(TrackWidth), Datum)

                        ' Vertical TR reads PlateDimens under their own names, as TL does. The
                        ' layout matches TL along Y and differs only in calling OverlapPlateRight
                        ' for the column position.
                        Case "TR"
                            '******************************************************************************************************
                            Dim Left_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Left)
                            Dim Bottom_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Bottom)
                            Dim Right_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Right)
                            Dim Top_Pix As Integer = CInt(SinglePlateStruct.EditPlate.PlateDimens.Top)

                            Select Case Method
                                ' Fixed vertical TR: every column runs downward from
                                ' PlateDimens.Top.
                                Case "Fixed" ' Pancake FIXED Jump'*********************************************************************

                                    For Trk As Integer = 0 To Tracks
                                        Try
                                            Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Ends
                                            Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Start
                                            Track_Len = Track_End - Track_Strt
                                        Catch ex As Exception
                                            Track_End = Nothing
                                            Track_Strt = Nothing
                                            Track_Len = Nothing
                                        End Try

                                        Nts_Len = CInt(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                        Nts_Cnt = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).Length * SinglePlateStruct.EditPlate.Scale)


                                        Nt_Pls = CInt(Right_Pix - (Trk + 1) * TrackWidth)
                                        'Nts plotted on Right to Left on Alternate nots
                                        OverlapPlateRight(Row, Plate, SinglePlateStruct.EditPlate, Trk, Left_Pix, Right_Pix, TrackWidth, Scale, False)
                                        ' OverlapPlateRight, called just before this line, gets
                                        ' PlateDimens.Left then Right. Y is the top edge plus the
                                        ' offset, 100 + 40 = 140 in the example.
                                        SinglePlateStruct.EditPlate.Track(Trk).Rect.Y = Top_Pix + Nts_Len
                                        SinglePlateStruct.EditPlate.Track(Trk).Rect.Width = CSng(TrackWidth)
                                        SinglePlateStruct.EditPlate.Track(Trk).Rect.Height = Nts_Cnt - Nts_Len
                                        'Draw Hatching'******************************************************************************
                                        Try
                                            LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr.Length - 1
                                        Catch ex As Exception
                                            Continue For
                                        End Try

                                        ReDim Preserve SinglePlateStruct.EditPlate.Track(Trk).Nots(LastNot)
                                        For Nots = 1 To LastNot
                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).TrackNumber = Trk + 1 Then
                                                Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Ends
                                                Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Start
                                                Track_Len = Track_End - Track_Strt
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Width = CSng(TrackWidth)
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Height = CSng(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.X = SinglePlateStruct.EditPlate.Track(Trk).Rect.X
                                                ' Top-edge hatch: 100 + 400 = 500.
                                                SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Y = CSng(Top_Pix + Track_Strt * SinglePlateStruct.EditPlate.Scale)
                                            End If
                                        Next
                                    Next
                                ' Raster vertical TR: even columns from the top edge, odd columns
                                ' mirrored from PlateDimens.Bottom.
                                Case "Raster" 'PANCAKE'*******************************************************************************
                                    For Trk As Integer = 0 To Tracks
                                        Try
                                            Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Ends
                                            Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(0).Start
                                            Track_Len = Track_End - Track_Strt
                                        Catch ex As Exception
                                            Track_End = Nothing
                                            Track_Strt = Nothing
                                            Track_Len = Nothing
                                        End Try
                                        Nts_Len = CInt(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                        Nts_Cnt = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).Length * SinglePlateStruct.EditPlate.Scale)

                                        If Math.IEEERemainder(Convert.ToDouble(Trk), 2) <> 0 Then
                                            Nt_Pls = CInt(Right_Pix - (Trk + 1) * TrackWidth)
                                            OverlapPlateRight(Row, Plate, SinglePlateStruct.EditPlate, Trk, Left_Pix, Right_Pix, TrackWidth, Scale, False)
                                            ' Odd column from the bottom: 900 - 600 = 300,
                                            ' reaching 860.
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Y = Bottom_Pix - Nts_Cnt
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Width = CSng(TrackWidth)
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Height = Nts_Cnt - Nts_Len
                                            'Draw Hatching'*****************************************************************************
                                            Try
                                                LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try

                                            ReDim Preserve SinglePlateStruct.EditPlate.Track(Trk).Nots(LastNot)
                                            For Nots = 1 To LastNot
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).TrackNumber = Trk + 1 Then
                                                    Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Ends
                                                    Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Start
                                                    Track_Len = Track_End - Track_Strt
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Width = CSng(TrackWidth)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Height = CSng(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.X = SinglePlateStruct.EditPlate.Track(Trk).Rect.X
                                                    ' Bottom-edge hatch: 900 - 520 = 380.
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Y = CSng(Bottom_Pix - Track_End * SinglePlateStruct.EditPlate.Scale)
                                                End If
                                            Next
                                        Else
                                            '**********************************************************************************

                                            Nt_Pls = CInt(Right_Pix - (Trk + 1) * TrackWidth)
                                            ' Even columns return to the top-edge placement, after
                                            ' OverlapPlateRight sets the column's X.
                                            OverlapPlateRight(Row, Plate, SinglePlateStruct.EditPlate, Trk, Left_Pix, Right_Pix, TrackWidth, Scale, False)
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Y = Top_Pix + Nts_Len
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Width = CSng(TrackWidth)
                                            SinglePlateStruct.EditPlate.Track(Trk).Rect.Height = Nts_Cnt - Nts_Len
                                            'Draw Hatching'******************************************************************

                                            Try
                                                LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr.Length - 1
                                            Catch ex As Exception
                                                Continue For
                                            End Try
                                            ReDim Preserve SinglePlateStruct.EditPlate.Track(Trk).Nots(LastNot)
                                            For Nots = 1 To LastNot
                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).TrackNumber = Trk + 1 Then
                                                    Track_End = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Ends
                                                    Track_Strt = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(Trk).NotsArr(Nots).Start
                                                    Track_Len = Track_End - Track_Strt
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Width = CSng(TrackWidth)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Height = CSng(Track_Len * SinglePlateStruct.EditPlate.Scale)
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.X = SinglePlateStruct.EditPlate.Track(Trk).Rect.X
                                                    ' Top-edge hatch for the even column, matching the
                                                    ' Fixed case.
                                                    SinglePlateStruct.EditPlate.Track(Trk).Nots(Nots).Rect.Y = CSng(Top_Pix + Track_Strt * SinglePlateStruct.EditPlate.Scale)
                                                End If
                                            Next
                                        End If

                                    Next
                            End Select
                            ' Same physical edge order as every vertical defect call, with the
                            ' upper-cased datum.
                            VerticalEditTransEditDefects(Row, Plate, Left_Pix, Right_Pix, Top_Pix, Bottom_Pix, CInt(TrackWidth), Datum)

                    End Select

            End Select

        Catch ex As Exception
            ' Any exception in the layout, a missing track entry or a defect filler, lands here.
            ' The message box shows the full exception text. Tracks placed before the failure keep
            ' their rectangles, and the rest stay at their defaults.
            MessageBox.Show(ex.ToString)
        End Try

        ' Runs after the Try whether or not the layout failed. It is not reached when an exception
        ' is raised before the Try, when reading the track count or calling SetupTrackAndDefects.
        GC.Collect()
    End Sub

#End Region

End Class
