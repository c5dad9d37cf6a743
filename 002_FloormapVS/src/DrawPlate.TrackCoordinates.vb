' Builds the drawing rectangles for every track of one plate, and for the entries of each track's
' NotsArr, in the coordinate record reached through SinglePlateStruct.PlateCoor. The plate is read
' from TankData, and a layout is chosen from three things: orientation ("H" or "V"), datum corner
' (BL, BR, TL or TR) and scan method (Fixed or Raster). In each layout the method sets a track's
' extent along its length and its thickness. The coordinate across the plate (Y for horizontal
' plates, X for vertical ones) is never written here, so it is whatever the record holds after the
' overlap call made for that track. The order of steps matters: SetupTrackAndDefects runs first,
' PlateHeight is then derived from DefNum, and the Track array is resized and Trans cleared before
' any rectangle is written. Each datum case ends by handing its rounded plate edges to
' FillTransDefects (horizontal) or VerticalTransDefects (vertical).
Option Explicit On
Option Strict On
Imports System.Math
Imports Newtonsoft.Json
Imports System.Runtime.InteropServices

Partial Public Class DrawPlate : Inherits FillGraphicData
        ''' <summary>
        ''' Row and Plate are 1-based. Every TankData lookup subtracts 1 from each, and the overlap
        ''' and defect calls receive them unchanged. Results go into SinglePlateStruct.PlateCoor:
        ''' one Track rectangle per entry of the plate's Track array and, per track, a Nots array
        ''' indexed like its NotsArr. Nothing is returned, and the caller reads the record
        ''' afterwards.
        ''' </summary>
        Private Sub FillTrackCoordinates(Row As Integer, Plate As Integer)
        'Set the track's X, Y, Width and Height

        Dim LastTrackInPlate, TrackNumber, LastNot, NotIndex As Integer
        ' DefNum is handed to SetupTrackAndDefects and read only after it, as the factor for
        ' PlateHeight. If it is still 0 after that call, every track and notch gets zero
        ' thickness.
        Dim DefNum As Integer
        ' NotEnd, NotStart and NotLength hold raw positions taken from NotsArr, not pixels. They
        ' are reused, first for the trim read from NotsArr(0) and then for each later entry. XPix
        ' is that trim scaled by Scale and YPix the scaled track length, each rounded on its own
        ' by CInt.
        Dim NotEnd, NotStart, NotLength, XPix, YPix As Integer
        ' The plate edges are rounded to Integer with CInt, which rounds halves to the even
        ' number. So an edge at 10.5 becomes 10 and one at 11.5 becomes 12, and every track of the
        ' plate is placed against these rounded values.
        Dim Left, Right, Bottom, Top As Integer
        ' Ex holds the plate's TankDatum as text and chooses the corner case. Scan holds the
        ' ScanMethod text and chooses Fixed or Raster inside each corner case. PlateOrient chooses
        ' the horizontal or vertical layout.
        Dim Ex, Scan, PlateOrient As String
        ' PlateHeight is the track thickness in pixels, kept as an unrounded Double. Horizontal
        ' tracks use it as Rect.Height and vertical tracks as Rect.Width. FillTransDefects
        ' receives it unrounded, while VerticalTransDefects receives it through CInt.
        Dim PlateHeight As Double
        Dim DefectLoc As Double
        Dim DefectLen As Double

        'Set the track's X, Y, Width and Height
        Dim CoorData As New GraphicsData
        Dim CoorPlaData As New SinglePlateStruct

        ' This call takes 0-based indexes (Row - 1, Plate - 1), unlike the overlap and defect
        ' calls further down, which take the 1-based Row and Plate. It runs before the check for a
        ' missing Track array, so it runs on every call. It is also given the record's
        ' DefectLength, DefectWidth and Scale. PlateHeight is computed from DefNum after this
        ' call, so whatever DefNum holds when it returns sets the thickness of every track and
        ' notch on the plate.
        SetupTrackAndDefects(Row - 1, Plate - 1, DefNum, DefectLoc, DefectLen, SinglePlateStruct.PlateCoor.DefectLength, SinglePlateStruct.PlateCoor.DefectWidth, SinglePlateStruct.PlateCoor.Scale)

            ' A plate with no Track array returns here, before the record's Track array is resized
            ' and before Trans is cleared. Both therefore keep the values they had at this point,
            ' and no rectangle is written.
            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track Is Nothing Then Exit Sub

            ' This is an upper bound, not a count: three tracks give 2. An empty Track array gives
            ' -1, which the ReDim below turns into an empty array, and then every track loop is
            ' skipped.
            LastTrackInPlate = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track.Length - 1

            ' ReDim without Preserve replaces the array, so every track element starts from its
            ' default value, including a zero rectangle. Tracks that no branch writes keep that
            ' zero rectangle, for example all of them when the scan method or datum matches no
            ' case. The size always matches the plate's Track array, which the loops index with
            ' the same TrackNumber.
            ReDim SinglePlateStruct.PlateCoor.Track(LastTrackInPlate)
            ' Trans is cleared on every call that gets past the missing-track check. This happens
            ' before the FillTransDefects or VerticalTransDefects call that ends each datum case,
            ' and no other statement in this method writes it.
            SinglePlateStruct.PlateCoor.Trans = Nothing

            ' Any exception inside this Try is passed on to the caller by the Catch at the end.
            ' Tracks after the failing one keep the empty rectangles from the ReDim above, and the
            ' defect placement for this plate is skipped. GC.Collect is not reached.
            Try

                ' Example: DefNum 4 and Scale 2.5 give PlateHeight 10.0. The product stays a
                ' Double, and each rectangle takes it through CSng. So it is not rounded to a
                ' whole number until the vertical defect calls apply CInt.
                PlateHeight = (DefNum * SinglePlateStruct.PlateCoor.Scale)
                ' The orientation comes straight from the plate record and chooses between the
                ' horizontal block and the vertical block below.
                PlateOrient = TankData.Tank.Row(Row - 1).Plates(Plate - 1).PlateOrientation
                PlateOrient.ToUpper()
                ' Only "H" and "V" are handled. Any other orientation matches neither case. Every
                ' track then keeps the zero rectangle from the ReDim, no defect call runs, and the
                ' method finishes without an error.
                Select Case PlateOrient

                    ' On a horizontal plate each track is a band PlateHeight tall that runs along
                    ' X. This method writes X, Width and Height for each band but never Rect.Y.
                    ' The Y a band ends up with is whatever the record holds after
                    ' OverlapPlateBottom or OverlapPlateTop, which is handed the record and the
                    ' track index.
                    Case "H"
                        'Plate is HORIZONTAL, the Tankdatum Plate = TL BL TR BR.


                        Ex = TankData.Tank.Row(Row - 1).Plates(Plate - 1).TankDatum.ToString
                        ' Ex is upper-cased before the datum Select, so datum text such as "bl"
                        ' becomes "BL" and reaches that case.
                        Ex = Ex.ToUpper()
                        ' ScanMethod is taken as text, and each datum case matches it against
                        ' "Fixed" and "Raster".
                        Scan = TankData.Tank.Row(Row - 1).Plates(Plate - 1).ScanMethod.ToString
                        Scan.ToUpper()

                        ' A datum other than BL, BR, TL or TR matches no case. The tracks keep the
                        ' zero rectangles from the ReDim, and FillTransDefects is not called for
                        ' this plate.
                        Select Case Ex
                            ' BL: Fixed tracks all grow from the left edge. Raster starts at the
                            ' left with track 0 and alternates sides. Y comes from
                            ' OverlapPlateBottom, which is given PlateBottom as the bottom edge.
                            Case "BL"
                                ' M-1-2 Tank datum first board in bottom left of plate, plates arranged in a conventional manner
                                Dim PlateBottom As Integer
                                ' The four edges are rounded once per datum case. Every track in
                                ' both scan branches and the closing FillTransDefects call then
                                ' use these same values, so all bands share one rounded left and
                                ' right edge.
                                Left = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Left)
                                ' PlateBottom is declared inside each datum case, so its value never
                                ' carries over between cases. In the horizontal cases it always
                                ' holds the rounded bottom edge.
                                PlateBottom = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Bottom)
                                Right = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Right)
                                ' In the BL case Top is only passed on, to OverlapPlateBottom and
                                ' FillTransDefects. No X or width computed here depends on it.
                                Top = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Top)

                                ' Scan is compared with "Fixed" and "Raster". A value matching
                                ' neither skips both loops and leaves the tracks as the ReDim made
                                ' them, and the method goes straight on to FillTransDefects.
                                Select Case Scan
                                    ' Fixed in BL: every band starts at the left edge plus its
                                    ' trim. Example: Left 100, Scale 2, NotsArr(0) with Start 0
                                    ' and Ends 10, and track Length 300. This gives XPix 20 and
                                    ' YPix 600, so X is 120 and Width is 580, ending at 700 = Left
                                    ' + YPix.
                                    Case "Fixed"

                                        '-*-
                                        ' LastTrackInPlate = (Number of tracks in the plate, which is 1 less than the array subscript)
                                        ' TrackNumber = Track Number
                                        '  PlateHeight = Width of track
                                        '  NotEnd = End position of machined notch converted to pixels
                                        '  NotStart = Start position of machined notch for given width converted to pixels
                                        '  NotLength = Length of Notch machined at this point // No longer used in the X direction
                                        '  XPix = Length of tubulars scanned in X direction converted to pixels
                                        '  X = Left side of the plate converted to pixels
                                        '  Y = Bottom side of the plate converted to pixels

                                        For TrackNumber = 0 To LastTrackInPlate

                                            ' A track without a NotsArr has no trim. XPix then
                                            ' becomes 0, so the band covers the full scaled length
                                            ' from its anchor edge and no Nots array is created
                                            ' for it.
                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                NotEnd = 0
                                                NotStart = 0
                                                NotLength = 0
                                            Else
                                                ' NotsArr(0) is not drawn as a notch. Its length is
                                                ' cut off the start of the track instead. An empty
                                                ' NotsArr throws on index 0 here and ends up like no
                                                ' notches at all, so nothing is trimmed. Later,
                                                ' LastNot becomes -1, Nots is sized empty, and the
                                                ' notch loop does not run.
                                                Try
                                                    ' Only the difference Ends minus Start is used as
                                                    ' the trim, not the positions themselves. Start 5
                                                    ' and Ends 15 trim 10, exactly like Start 0 and Ends
                                                    ' 10.
                                                    NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                                    NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                                    NotLength = NotEnd - NotStart
                                                Catch ex1 As Exception
                                                    NotEnd = 0
                                                    NotStart = 0
                                                    NotLength = 0
                                                End Try
                                            End If
                                            ' XPix and YPix are rounded separately, so Width can
                                            ' differ by one from the rounded scaled difference.
                                            ' Example: with Scale 1.5, a trim of 3 and a length of
                                            ' 9, XPix is CInt(4.5) = 4 and YPix is CInt(13.5) =
                                            ' 14. Width is then 10, not 9.
                                            XPix = CInt(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                            ' The scaled track Length is where the far end of the
                                            ' band lies, measured from the anchor edge. A trim
                                            ' longer than the track makes the Width below
                                            ' negative.
                                            YPix = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PlateCoor.Scale)
                                            ' Left-anchored: the band begins XPix in from Left, so
                                            ' the trim is taken off its left end.
                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.X = CSng(Left + XPix)
                                            'Overlap for correct botom and top, depend on frist test shell
                                            OverlapPlateBottom(Row, Plate, SinglePlateStruct.PlateCoor, TrackNumber, Top, PlateBottom, PlateHeight, SinglePlateStruct.PlateCoor.Scale, False)
                                            ' Width is the scaled length minus the trim. The right
                                            ' end of the band therefore sits at Left + YPix,
                                            ' whatever the trim is.
                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Width = CSng(YPix - XPix)
                                            ' All bands of the plate get the same height,
                                            ' PlateHeight converted with CSng and not rounded.
                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Height = CSng(PlateHeight)
                                            '*************************************************************
                                            ' This ONLY works for Fixed Scan Type as the Width is included in "PlateHeight"
                                            '*************************************************************

                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                            Else
                                                Try
                                                    ' The If above has already ruled out Nothing, so
                                                    ' LastNot is the length minus one. If this read
                                                    ' fails, the rest of this track is skipped and the
                                                    ' loop moves to the next track, keeping the track
                                                    ' rectangle already set.
                                                    LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                                Catch

                                                    Continue For
                                                End Try

                                                ' Nots is sized to match NotsArr entry for entry, so
                                                ' Nots(i) belongs to NotsArr(i). Entry 0 is never
                                                ' written by this method and keeps its default
                                                ' rectangle. So does any entry skipped by the
                                                ' track-number test or by a caught error.
                                                ReDim Preserve SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(LastNot)

                                                ' The loop starts at 1 because entry 0 has already
                                                ' been used up as the trim at the start of the
                                                ' track. When a track has only one entry, LastNot is
                                                ' 0 and no notch is drawn for it.
                                                For NotIndex = 1 To LastNot
                                                    Try
                                                        ' An entry is drawn only if its own TrackNumber,
                                                        ' which counts from 1, equals this 0-based index
                                                        ' plus one. For example, track index 2 takes only
                                                        ' entries marked 3. Entries that fail the test keep
                                                        ' a zero rectangle in Nots.
                                                        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).TrackNumber = TrackNumber + 1 Then
                                                            NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Ends
                                                            NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Start
                                                            NotLength = NotEnd - NotStart
                                                            ' The entry's size along the band is its scaled
                                                            ' length, and its thickness equals the band's.
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Width = CSng(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Height = CSng(PlateHeight)
                                                            ' Left-anchored position: X is Left plus the scaled
                                                            ' Start, measured from the plate edge and not from
                                                            ' the trimmed start of the band. Example: Left 100,
                                                            ' Scale 2, Start 50 and Ends 60 give X 200 and Width
                                                            ' 20, covering 200 to 220.
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.X = CSng(Left + (NotStart * SinglePlateStruct.PlateCoor.Scale))
                                                            ' Y is copied from the track rectangle after
                                                            ' OverlapPlateBottom has run for this track. So any
                                                            ' Y that call left in the record is shared by the
                                                            ' entry, and copying it before that call would take
                                                            ' the zero Y from the ReDim instead.
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Y = SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Y
                                                        End If
                                                    Catch ex13 As Exception
                                                    End Try

                                                Next
                                            End If
                                        Next

                                    ' Raster in BL: each track still reads its own trim and
                                    ' length. Only the anchor edge changes, and it follows the
                                    ' parity of the track index.
                                    Case "Raster"

                                        For TrackNumber = 0 To LastTrackInPlate

                                            ' The trim is read again for each raster track, so
                                            ' tracks with different first entries start at
                                            ' different offsets from their anchor edge.
                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                NotEnd = 0
                                                NotStart = 0
                                                NotLength = 0
                                            Else
                                                Try
                                                    NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                                    NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                                    NotLength = NotEnd - NotStart
                                                Catch ex1 As Exception
                                                    NotEnd = 0
                                                    NotStart = 0
                                                    NotLength = 0
                                                End Try
                                            End If
                                            XPix = CInt(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                            YPix = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PlateCoor.Scale)
                                            ' IEEERemainder(n, 2) is 0 for an even n and 1 or -1
                                            ' for an odd n. For 3 it gives -1, because 3 / 2
                                            ' rounds to 2. So this test is true exactly for odd
                                            ' indexes, and in BL those bands are anchored on the
                                            ' right edge.
                                            If IEEERemainder(Convert.ToDouble(TrackNumber), 2) <> 0 Then

                                                ' Right-anchored: X is Right - YPix and Width is
                                                ' YPix - XPix, so the trim comes off the right end.
                                                ' Example: Right 900, YPix 600 and XPix 20 give X
                                                ' 300 and Width 580, ending at 880.
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.X = CSng(Right - YPix)
                                                NotStart = CInt(PlateBottom - ((TrackNumber + 1) * PlateHeight))
                                                'Overlap for correct botom and top, depend on frist test shell
                                                OverlapPlateBottom(Row, Plate, SinglePlateStruct.PlateCoor, TrackNumber, Top, PlateBottom, PlateHeight, SinglePlateStruct.PlateCoor.Scale, False)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Width = CSng(YPix - XPix)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Height = CSng(PlateHeight)

                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                Else
                                                    Try
                                                        ' Same count as in the Fixed branch. A failure here
                                                        ' moves on to the next track and skips the
                                                        ' alternating placement of this track's entries.
                                                        LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                                    Catch
                                                        Continue For
                                                    End Try

                                                    ReDim Preserve SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(LastNot)

                                                    For NotIndex = 1 To LastNot
                                                        Try
                                                            ' The same 1-based track-number test as in Fixed.
                                                            ' Odd index 1 takes only entries marked 2.
                                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).TrackNumber = TrackNumber + 1 Then
                                                                NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Ends
                                                                NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Start
                                                                NotLength = NotEnd - NotStart
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Width = CSng(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Height = CSng(PlateHeight)
                                                                ' Mirrored position: X is Right minus the scaled
                                                                ' Ends, so positions count from the right edge to
                                                                ' match the right-anchored band. Example: Right 900,
                                                                ' Scale 2, Start 50 and Ends 60 give X 780 and Width
                                                                ' 20, covering 780 to 800, which is 100 to 120 in
                                                                ' from the right.
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.X = CSng(Right - (NotEnd * SinglePlateStruct.PlateCoor.Scale))
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Y = SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Y
                                                            End If
                                                        Catch ex13 As Exception
                                                        End Try

                                                    Next
                                                End If

                                            Else
                                                ' Even indexes, track 0 among them, are placed as in
                                                ' the Fixed branch, from Left plus the trim.
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.X = CSng(Left + XPix)
                                                NotStart = CInt(PlateBottom - ((TrackNumber + 1) * PlateHeight))
                                                'Overlap for correct botom and top, depend on frist test shell
                                                OverlapPlateBottom(Row, Plate, SinglePlateStruct.PlateCoor, TrackNumber, Top, PlateBottom, PlateHeight, SinglePlateStruct.PlateCoor.Scale, False)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Width = CSng(YPix - XPix)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Height = CSng(PlateHeight)

                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                Else
                                                    Try
                                                        LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                                    Catch
                                                        Continue For
                                                    End Try

                                                    ReDim Preserve SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(LastNot)

                                                    For NotIndex = 1 To LastNot
                                                        Try
                                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).TrackNumber = TrackNumber + 1 Then
                                                                NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Ends
                                                                NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Start
                                                                NotLength = NotEnd - NotStart
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Width = CSng(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Height = CSng(PlateHeight)
                                                                ' Even bands measure their entries from Left, the
                                                                ' same way as in the Fixed branch.
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.X = CSng(Left + (NotStart * SinglePlateStruct.PlateCoor.Scale))
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Y = SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Y
                                                            End If
                                                        Catch ex13 As Exception
                                                        End Try

                                                    Next
                                                End If
                                            End If
                                        Next

                                End Select
                                ' PlateBottom goes in as the bottom edge and PlateHeight as an unrounded
                                ' Double. This call runs after the scan Select whatever the scan
                                ' method was, so an unmatched method still reaches it with empty
                                ' track rectangles.
                                FillTransDefects(Row, Plate, Left, Right, Top, PlateBottom, PlateHeight, Ex)

                            ' BR horizontal is the mirror of BL. Fixed bands all grow from the
                            ' right edge. Raster puts even indexes, track 0 first, on the right
                            ' and odd ones on the left. Y still comes through OverlapPlateBottom
                            ' with PlateBottom as the bottom edge.
                            Case "BR"
                                ' E-1 TestShell 1 in lower right corner, running up to other corner, then starting in top left of plate going to the right
                                Dim PlateBottom As Integer
                                Left = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Left)
                                PlateBottom = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Bottom)
                                Right = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Right)
                                ' Top here, as in BL, is only passed to OverlapPlateBottom and
                                ' FillTransDefects.
                                Top = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Top)
                                Select Case Scan
                                    ' Fixed in BR: every band is right-anchored, so each track
                                    ' covers Right - YPix to Right - XPix.
                                    Case "Fixed"

                                        '-*-
                                        ' LastTrackInPlate = (Number of tracks in the plate, which is 1 less than the array subscript)
                                        ' TrackNumber = Track Number
                                        '  PlateHeight = Width of track
                                        '  NotEnd = End position of machined notch converted to pixels
                                        '  NotStart = Start position of machined notch for given width converted to pixels
                                        '  NotLength = Length of Notch machined at this point // No longer used in the X direction
                                        '  XPix = Length of tubulars scanned in X direction converted to pixels
                                        '  X = Left side of the plate converted to pixels
                                        '  Y = Bottom side of the plate converted to pixels

                                        For TrackNumber = 0 To LastTrackInPlate

                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                NotEnd = 0
                                                NotStart = 0
                                                NotLength = 0
                                            Else
                                                Try
                                                    NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                                    NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                                    NotLength = NotEnd - NotStart
                                                Catch ex1 As Exception
                                                    NotEnd = 0
                                                    NotStart = 0
                                                    NotLength = 0
                                                End Try
                                            End If
                                            XPix = CInt(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                            YPix = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PlateCoor.Scale)
                                            ' Width and Height are set before X here. The result
                                            ' is the same as the BL order, because none of the
                                            ' three values is computed from another.
                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Width = CSng(YPix - XPix)
                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Height = CSng(PlateHeight)
                                            ' Example: Right 900, Scale 2, trim 10 and Length 300
                                            ' give XPix 20 and YPix 600. X is then 300, and the
                                            ' band covers 300 to 880.
                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.X = CSng(Right - YPix)
                                            YPix = CInt(PlateBottom - ((TrackNumber + 1) * PlateHeight))
                                            'Overlap for correct botom and top, depend on frist test shell
                                            OverlapPlateBottom(Row, Plate, SinglePlateStruct.PlateCoor, TrackNumber, Top, PlateBottom, PlateHeight, SinglePlateStruct.PlateCoor.Scale, False)
                                            '*************************************************************
                                            ' This ONLY works for Fixed Scan Type as the Width is included in "PlateHeight"
                                            '*************************************************************

                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                            Else
                                                Try
                                                    ' A failed count skips this track's entries. The
                                                    ' band rectangle set above stays as it is.
                                                    LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                                Catch
                                                    Continue For
                                                End Try

                                                ReDim Preserve SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(LastNot)

                                                For NotIndex = 1 To LastNot
                                                    Try
                                                        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).TrackNumber = TrackNumber + 1 Then
                                                            NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Ends
                                                            NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Start
                                                            NotLength = NotEnd - NotStart
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Width = CSng(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Height = CSng(PlateHeight)
                                                            ' Each entry is measured from the right edge,
                                                            ' matching the right-anchored band. An entry with
                                                            ' Ends 60 at Scale 2 has its X at Right - 120.
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.X = CSng(Right - (NotEnd * SinglePlateStruct.PlateCoor.Scale))
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Y = SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Y
                                                        End If
                                                    Catch ex13 As Exception
                                                    End Try

                                                Next
                                            End If
                                        Next

                                    ' Raster in BR: the parity is the reverse of BL, with odd
                                    ' indexes on the left and even ones on the right.
                                    Case "Raster"

                                        For TrackNumber = 0 To LastTrackInPlate

                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                NotEnd = 0
                                                NotStart = 0
                                                NotLength = 0
                                            Else
                                                Try
                                                    NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                                    NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                                    NotLength = NotEnd - NotStart
                                                Catch ex1 As Exception
                                                    NotEnd = 0
                                                    NotStart = 0
                                                    NotLength = 0
                                                End Try
                                            End If
                                            XPix = CInt(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                            YPix = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PlateCoor.Scale)
                                            ' True for odd indexes, which in BR are left-anchored.
                                            ' Track 1 therefore begins at Left + XPix.
                                            If IEEERemainder(Convert.ToDouble(TrackNumber), 2) <> 0 Then

                                                ' Example: Left 100, XPix 20 and YPix 600 give X 120
                                                ' and Width 580.
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.X = CSng(Left + XPix)
                                                NotStart = CInt(PlateBottom - ((TrackNumber + 1) * PlateHeight))
                                                'Overlap for correct botom and top, depend on frist test shell
                                                OverlapPlateBottom(Row, Plate, SinglePlateStruct.PlateCoor, TrackNumber, Top, PlateBottom, PlateHeight, SinglePlateStruct.PlateCoor.Scale, False)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Width = CSng(YPix - XPix)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Height = CSng(PlateHeight)

                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                Else
                                                    Try
                                                        LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                                    Catch
                                                        Continue For
                                                    End Try

                                                    ReDim Preserve SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(LastNot)

                                                    For NotIndex = 1 To LastNot
                                                        Try
                                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).TrackNumber = TrackNumber + 1 Then
                                                                NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Ends
                                                                NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Start
                                                                NotLength = NotEnd - NotStart
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Width = CSng(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Height = CSng(PlateHeight)
                                                                ' A left-anchored band measures its entries from
                                                                ' Left. Start 50 at Scale 2 puts X at Left + 100.
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.X = CSng(Left + (NotStart * SinglePlateStruct.PlateCoor.Scale))
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Y = SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Y
                                                            End If
                                                        Catch ex13 As Exception
                                                        End Try

                                                    Next
                                                End If

                                            Else
                                                ' Even indexes, track 0 included, are right-anchored
                                                ' in BR, the same as every band in BR Fixed.
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.X = CSng(Right - YPix)
                                                NotStart = CInt(PlateBottom - ((TrackNumber + 1) * PlateHeight))
                                                'Overlap for correct botom and top, depend on frist test shell
                                                OverlapPlateBottom(Row, Plate, SinglePlateStruct.PlateCoor, TrackNumber, Top, PlateBottom, PlateHeight, SinglePlateStruct.PlateCoor.Scale, False)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Width = CSng(YPix - XPix)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Height = CSng(PlateHeight)

                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                Else
                                                    Try
                                                        LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                                    Catch
                                                        Continue For
                                                    End Try

                                                    ReDim Preserve SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(LastNot)

                                                    For NotIndex = 1 To LastNot
                                                        Try
                                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).TrackNumber = TrackNumber + 1 Then
                                                                NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Ends
                                                                NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Start
                                                                NotLength = NotEnd - NotStart
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Width = CSng(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Height = CSng(PlateHeight)
                                                                ' Entries of the right-anchored even bands are
                                                                ' measured from the right edge, as in BR Fixed.
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.X = CSng(Right - (NotEnd * SinglePlateStruct.PlateCoor.Scale))
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Y = SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Y
                                                            End If
                                                        Catch ex13 As Exception
                                                        End Try

                                                    Next
                                                End If
                                            End If
                                        Next

                                End Select
                                ' Same call as in BL, made with this case's rounded edges and Ex
                                ' holding "BR".
                                FillTransDefects(Row, Plate, Left, Right, Top, PlateBottom, PlateHeight, Ex)


                            ' TL horizontal uses OverlapPlateTop instead of OverlapPlateBottom,
                            ' still handing it both Top and PlateBottom. Fixed bands grow from the
                            ' left. Raster puts even indexes on the left and odd ones on the
                            ' right, the same parity as BL.
                            Case "TL"
                                ' E-2 TestShell 1 in upper left corner, running down to the other corner, then up the right of plate, down on the left, up on the right....
                                Dim PlateBottom As Integer
                                Left = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Left)
                                PlateBottom = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Bottom)
                                Right = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Right)
                                Top = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Top)
                                Select Case Scan
                                    ' Fixed in TL: the X, Width and Height rules are the same as
                                    ' BL Fixed. Only the overlap call differs.
                                    Case "Fixed"

                                        '-*-
                                        ' LastTrackInPlate = (Number of tracks in the plate, which is 1 less than the array subscript)
                                        ' TrackNumber = Track Number
                                        '  PlateHeight = Width of track
                                        '  NotEnd = End position of machined notch converted to pixels
                                        '  NotStart = Start position of machined notch for given width converted to pixels
                                        '  NotLength = Length of Notch machined at this point // No longer used in the X direction
                                        '  XPix = Length of tubulars scanned in X direction converted to pixels
                                        '  X = Left side of the plate converted to pixels
                                        '  Y = Bottom side of the plate converted to pixels

                                        For TrackNumber = 0 To LastTrackInPlate

                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                NotEnd = 0
                                                NotStart = 0
                                                NotLength = 0
                                            Else
                                                Try
                                                    NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                                    NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                                    NotLength = NotEnd - NotStart
                                                Catch ex1 As Exception
                                                    NotEnd = 0
                                                    NotStart = 0
                                                    NotLength = 0
                                                End Try
                                            End If
                                            XPix = CInt(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                            YPix = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PlateCoor.Scale)

                                            ' Left and PlateBottom are read from PlateDimens again
                                            ' for each track. They give the same rounded values as
                                            ' at the start of the case, so later tracks and
                                            ' FillTransDefects see unchanged edges.
                                            Left = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Left)
                                            PlateBottom = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Bottom)

                                            ' Left-anchored: the trim comes off the left end, and
                                            ' the band ends at Left + YPix.
                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.X = CSng(Left + XPix)
                                            NotStart = CInt(Top + (TrackNumber * PlateHeight))
                                            'Overlap for correct botom and top, depend on frist test shell
                                            OverlapPlateTop(Row, Plate, SinglePlateStruct.PlateCoor, TrackNumber, Top, PlateBottom, PlateHeight, SinglePlateStruct.PlateCoor.Scale, False)
                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Width = CSng(YPix - XPix)
                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Height = CSng(PlateHeight)
                                            '*************************************************************
                                            ' This ONLY works for Fixed Scan Type as the Width is included in "PlateHeight"
                                            '*************************************************************

                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                            Else
                                                Try
                                                    LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                                Catch
                                                    Continue For
                                                End Try

                                                ReDim Preserve SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(LastNot)

                                                For NotIndex = 1 To LastNot
                                                    Try
                                                        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).TrackNumber = TrackNumber + 1 Then
                                                            NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Ends
                                                            NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Start
                                                            NotLength = NotEnd - NotStart
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Width = CSng(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Height = CSng(PlateHeight)
                                                            ' Entries of a left-anchored band are placed from
                                                            ' Left plus their scaled Start.
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.X = CSng(Left + (NotStart * SinglePlateStruct.PlateCoor.Scale))
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Y = SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Y
                                                        End If
                                                    Catch ex13 As Exception
                                                    End Try

                                                Next
                                            End If
                                        Next

                                    ' Raster in TL alternates like BL, with even indexes left and
                                    ' odd ones right. The overlap call is the top-edge one for
                                    ' both.
                                    Case "Raster"

                                        For TrackNumber = 0 To LastTrackInPlate

                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                NotEnd = 0
                                                NotStart = 0
                                                NotLength = 0
                                            Else
                                                Try
                                                    NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                                    NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                                    NotLength = NotEnd - NotStart
                                                Catch ex1 As Exception
                                                    NotEnd = 0
                                                    NotStart = 0
                                                    NotLength = 0
                                                End Try
                                            End If
                                            XPix = CInt(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                            YPix = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PlateCoor.Scale)
                                            ' True for odd indexes, which are right-anchored in
                                            ' TL.
                                            If IEEERemainder(Convert.ToDouble(TrackNumber), 2) <> 0 Then

                                                ' Example: Right 900 and YPix 600 put X at 300. With
                                                ' XPix 20 the band ends at 880.
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.X = CSng(Right - YPix)
                                                NotStart = CInt(Top + (TrackNumber * PlateHeight))
                                                'Overlap for correct botom and top, depend on frist test shell
                                                OverlapPlateTop(Row, Plate, SinglePlateStruct.PlateCoor, TrackNumber, Top, PlateBottom, PlateHeight, SinglePlateStruct.PlateCoor.Scale, False)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Width = CSng(YPix - XPix)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Height = CSng(PlateHeight)

                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                Else
                                                    Try
                                                        LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                                    Catch
                                                        Continue For
                                                    End Try

                                                    ReDim Preserve SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(LastNot)

                                                    For NotIndex = 1 To LastNot
                                                        Try
                                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).TrackNumber = TrackNumber + 1 Then
                                                                NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Ends
                                                                NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Start
                                                                NotLength = NotEnd - NotStart
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Width = CSng(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Height = CSng(PlateHeight)
                                                                ' Mirrored from the right edge to match this
                                                                ' right-anchored band. Ends 60 at Scale 2 puts X at
                                                                ' Right - 120.
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.X = CSng(Right - (NotEnd * SinglePlateStruct.PlateCoor.Scale))
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Y = SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Y
                                                            End If
                                                        Catch ex13 As Exception
                                                        End Try

                                                    Next
                                                End If

                                            Else
                                                ' Even indexes start from the left edge plus their
                                                ' trim, as in TL Fixed.
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.X = CSng(Left + XPix)
                                                NotStart = CInt(Top + (TrackNumber * PlateHeight))
                                                'Overlap for correct botom and top, depend on frist test shell
                                                OverlapPlateTop(Row, Plate, SinglePlateStruct.PlateCoor, TrackNumber, Top, PlateBottom, PlateHeight, SinglePlateStruct.PlateCoor.Scale, False)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Width = CSng(YPix - XPix)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Height = CSng(PlateHeight)

                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                Else
                                                    Try
                                                        LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                                    Catch
                                                        Continue For
                                                    End Try

                                                    ReDim Preserve SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(LastNot)

                                                    For NotIndex = 1 To LastNot
                                                        Try
                                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).TrackNumber = TrackNumber + 1 Then
                                                                NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Ends
                                                                NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Start
                                                                NotLength = NotEnd - NotStart
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Width = CSng(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Height = CSng(PlateHeight)
                                                                ' Measured from Left, the same as the left-anchored
                                                                ' bands in TL Fixed.
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.X = CSng(Left + (NotStart * SinglePlateStruct.PlateCoor.Scale))
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Y = SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Y
                                                            End If
                                                        Catch ex13 As Exception
                                                        End Try

                                                    Next
                                                End If
                                            End If
                                        Next

                                End Select
                                ' Same call as in the other horizontal cases, with Ex holding
                                ' "TL".
                                FillTransDefects(Row, Plate, Left, Right, Top, PlateBottom, PlateHeight, Ex)

                            ' TR horizontal uses OverlapPlateTop. Fixed bands grow from the right.
                            ' Raster puts even indexes on the right and odd ones on the left, the
                            ' same parity as BR.
                            Case "TR"
                                ' E-3  TestShell 1 in upper right corner,running down and back to the left to the upper left corner of the plate, then down the right of plate going to the left.....
                                Dim PlateBottom As Integer
                                Left = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Left)
                                PlateBottom = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Bottom)
                                Right = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Right)
                                Top = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Top)
                                Select Case Scan
                                    ' Fixed in TR: right-anchored like BR Fixed, but placed across
                                    ' the plate by the top-edge overlap call.
                                    Case "Fixed"

                                        '-*-
                                        ' LastTrackInPlate = (Number of tracks in the plate, which is 1 less than the array subscript)
                                        ' TrackNumber = Track Number
                                        '  PlateHeight = Width of track
                                        '  NotEnd = End position of machined notch converted to pixels
                                        '  NotStart = Start position of machined notch for given width converted to pixels
                                        '  NotLength = Length of Notch machined at this point // No longer used in the X direction
                                        '  XPix = Length of tubulars scanned in X direction converted to pixels
                                        '  X = Left side of the plate converted to pixels
                                        '  Y = Bottom side of the plate converted to pixels

                                        For TrackNumber = 0 To LastTrackInPlate

                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                NotEnd = 0
                                                NotStart = 0
                                                NotLength = 0
                                            Else
                                                Try
                                                    NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                                    NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                                    NotLength = NotEnd - NotStart
                                                Catch ex1 As Exception
                                                    NotEnd = 0
                                                    NotStart = 0
                                                    NotLength = 0
                                                End Try
                                            End If
                                            XPix = CInt(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                            YPix = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PlateCoor.Scale)
                                            ' Right-anchored: the band covers Right - YPix to
                                            ' Right - XPix. A 300-long track at Scale 2 with trim
                                            ' 10 spans 600 - 20 = 580 pixels.
                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.X = CSng(Right - YPix)
                                            NotStart = CInt(Top + (TrackNumber * PlateHeight))
                                            'Overlap for correct botom and top, depend on frist test shell
                                            OverlapPlateTop(Row, Plate, SinglePlateStruct.PlateCoor, TrackNumber, Top, PlateBottom, PlateHeight, SinglePlateStruct.PlateCoor.Scale, False)
                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Width = CSng(YPix - XPix)
                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Height = CSng(PlateHeight)
                                            '*************************************************************
                                            ' This ONLY works for Fixed Scan Type as the Width is included in "PlateHeight"
                                            '*************************************************************

                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                            Else
                                                Try
                                                    LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                                Catch
                                                    Continue For
                                                End Try

                                                ReDim Preserve SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(LastNot)

                                                For NotIndex = 1 To LastNot
                                                    Try
                                                        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).TrackNumber = TrackNumber + 1 Then
                                                            NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Ends
                                                            NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Start
                                                            NotLength = NotEnd - NotStart
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Width = CSng(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Height = CSng(PlateHeight)
                                                            ' Entries count from the right edge, matching the
                                                            ' band's anchor.
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.X = CSng(Right - (NotEnd * SinglePlateStruct.PlateCoor.Scale))
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Y = SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Y
                                                        End If
                                                    Catch ex13 As Exception
                                                    End Try

                                                Next
                                            End If
                                        Next

                                    ' Raster in TR: odd indexes are left-anchored and even ones
                                    ' right-anchored, as in BR.
                                    Case "Raster"

                                        For TrackNumber = 0 To LastTrackInPlate

                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                NotEnd = 0
                                                NotStart = 0
                                                NotLength = 0
                                            Else
                                                Try
                                                    NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                                    NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                                    NotLength = NotEnd - NotStart
                                                Catch ex1 As Exception
                                                    NotEnd = 0
                                                    NotStart = 0
                                                    NotLength = 0
                                                End Try
                                            End If
                                            XPix = CInt(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                            YPix = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PlateCoor.Scale)
                                            ' True for odd indexes, which start at Left + XPix in
                                            ' TR.
                                            If IEEERemainder(Convert.ToDouble(TrackNumber), 2) <> 0 Then

                                                ' Example: Left 100 and XPix 20 put X at 120. With
                                                ' YPix 600 the band ends at 700.
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.X = CSng(Left + XPix)
                                                NotStart = CInt(Top + (TrackNumber * PlateHeight))
                                                'Overlap for correct botom and top, depend on frist test shell
                                                OverlapPlateTop(Row, Plate, SinglePlateStruct.PlateCoor, TrackNumber, Top, PlateBottom, PlateHeight, SinglePlateStruct.PlateCoor.Scale, False)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Width = CSng(YPix - XPix)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Height = CSng(PlateHeight)

                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                Else
                                                    Try
                                                        LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                                    Catch
                                                        Continue For
                                                    End Try

                                                    ReDim Preserve SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(LastNot)

                                                    For NotIndex = 1 To LastNot
                                                        Try
                                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).TrackNumber = TrackNumber + 1 Then
                                                                NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Ends
                                                                NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Start
                                                                NotLength = NotEnd - NotStart
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Width = CSng(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Height = CSng(PlateHeight)
                                                                ' A left-anchored band places its entries from Left
                                                                ' plus the scaled Start.
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.X = CSng(Left + (NotStart * SinglePlateStruct.PlateCoor.Scale))
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Y = SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Y
                                                            End If
                                                        Catch ex13 As Exception
                                                        End Try

                                                    Next
                                                End If

                                            Else
                                                ' Even indexes, track 0 among them, are
                                                ' right-anchored, the same as TR Fixed.
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.X = CSng(Right - YPix)
                                                NotStart = CInt(Top + (TrackNumber * PlateHeight))
                                                'Overlap for correct botom and top, depend on frist test shell
                                                OverlapPlateTop(Row, Plate, SinglePlateStruct.PlateCoor, TrackNumber, Top, PlateBottom, PlateHeight, SinglePlateStruct.PlateCoor.Scale, False)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Width = CSng(YPix - XPix)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Height = CSng(PlateHeight)

                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                Else
                                                    Try
                                                        LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                                    Catch
                                                        Continue For
                                                    End Try

                                                    ReDim Preserve SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(LastNot)

                                                    For NotIndex = 1 To LastNot
                                                        Try
                                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).TrackNumber = TrackNumber + 1 Then
                                                                NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Ends
                                                                NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Start
                                                                NotLength = NotEnd - NotStart
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Width = CSng(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Height = CSng(PlateHeight)
                                                                ' Measured from the right edge, as in TR Fixed.
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.X = CSng(Right - (NotEnd * SinglePlateStruct.PlateCoor.Scale))
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Y = SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Y
                                                            End If
                                                        Catch ex13 As Exception
                                                        End Try

                                                    Next
                                                End If
                                            End If
                                        Next

                                End Select
                                ' Same call as in the other horizontal cases, with Ex holding
                                ' "TR".
                                FillTransDefects(Row, Plate, Left, Right, Top, PlateBottom, PlateHeight, Ex)

                        End Select

                    ' On a vertical plate each track is a column PlateHeight wide that runs along
                    ' Y. This method writes Y, Width and Height but never Rect.X. A column's X is
                    ' whatever the record holds after OverlapPlateLeft or OverlapPlateRight, and
                    ' each entry copies that X.
                    Case "V"

                        'Plate is VERTICAL, the Tankdatum Plate = TL BL TR BR.
                        'Vertical scanning, bottom/top left/right & overlap,
                        'left to right & vice versa

                        Ex = TankData.Tank.Row(Row - 1).Plates(Plate - 1).TankDatum.ToString

                        ' Upper-cased for the same reason as in the horizontal block, so the
                        ' corner cases below match "BL", "BR", "TL" and "TR".
                        Ex = Ex.ToUpper()
                        ' ScanMethod is taken as text, as in the horizontal block, and matched
                        ' against "Fixed" and "Raster".
                        Scan = TankData.Tank.Row(Row - 1).Plates(Plate - 1).ScanMethod.ToString
                        Scan.ToUpper()

                        ' A datum matching none of the four cases leaves the columns as zero
                        ' rectangles, and VerticalTransDefects is not called.
                        Select Case Ex

                            Case "BL"
                                '-------------
                                ' F-1
                                Left = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Left)
                                ' Bottom is used only in the vertical cases. The horizontal cases
                                ' keep the bottom edge in PlateBottom.
                                Bottom = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Bottom)
                                ' In the vertical cases Right is only passed on, to the overlap
                                ' call and VerticalTransDefects. No Y or height is computed from
                                ' it.
                                Right = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Right)
                                Top = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Top)
                                ' A scan value matching neither case leaves the columns as the
                                ' ReDim made them and goes straight on to VerticalTransDefects.
                                Select Case Scan

                                    ' Fixed in BL vertical: every column is placed from the bottom
                                    ' edge. Example: Bottom 800, Scale 2, trim 10 and Length 300
                                    ' give XPix 20 and YPix 600. Y is then 200 and Height 580,
                                    ' covering 200 to 780, so the trim comes off the Bottom end.
                                    Case "Fixed"

                                        '-*-

                                        '  PlateHeight = Width of track
                                        '  NotEnd = End position of machined notch converted to pixels
                                        '  NotStart = Start position of machined notch for given width converted to pixels
                                        '  NotLength = Length of Notch machined at this point // No longer used in the X direction
                                        '  XPix = Length of tubulars scanned in X direction converted to pixels
                                        '  X = Left side of the plate converted to pixels
                                        '  Y = Bottom side of the plate converted to pixels



                                        For TrackNumber = 0 To LastTrackInPlate

                                            ' A column without a NotsArr has no trim and covers
                                            ' the full scaled length from Bottom.
                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                NotEnd = 0
                                                NotStart = 0
                                                NotLength = 0
                                            Else
                                                Try
                                                    NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                                    NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                                    NotLength = NotEnd - NotStart
                                                Catch ex1 As Exception
                                                    NotEnd = 0
                                                    NotStart = 0
                                                    NotLength = 0
                                                End Try
                                            End If
                                            ' XPix is the trim, which in a vertical layout
                                            ' shortens the column along Y. It is not an X offset.
                                            XPix = CInt(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                            ' The scaled length decides how far the column reaches
                                            ' from its anchor edge. A length of 300 at Scale 2
                                            ' reaches 600 pixels.
                                            YPix = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PlateCoor.Scale)


                                            '*************************************************************
                                            ' This ONLY works for Fixed Scan Type
                                            '*************************************************************

                                            ' TrackNumber = Track Number
                                            ' LastTrackInPlate = (Number of tracks in the plate, which is 1 less than the array subscript)


                                            NotStart = CInt(Left + (TrackNumber * PlateHeight))


                                            ' OverlapPlateLeft is handed the plate's Left and
                                            ' Right edges, the unrounded PlateHeight and Scale,
                                            ' but not Top or Bottom. BL and TL vertical use this
                                            ' call, while BR and TR use OverlapPlateRight. Every
                                            ' overlap call in this method passes False as its last
                                            ' argument.
                                            OverlapPlateLeft(Row, Plate,
                                            SinglePlateStruct.PlateCoor, TrackNumber,
                                            Left, Right, PlateHeight, SinglePlateStruct.PlateCoor.Scale, False)

                                            ' Bottom-anchored: Y is Bottom - YPix and Height is
                                            ' YPix - XPix, so the column stops XPix short of
                                            ' Bottom.
                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Y = CSng(Bottom - YPix)
                                            ' Width and Height swap roles compared with horizontal
                                            ' tracks. The thickness goes into Width and the
                                            ' trimmed length into Height.
                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Width = CSng(PlateHeight)
                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Height = CSng(YPix - XPix)


                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                            Else
                                                Try
                                                    ' A failed count skips this column's entries and
                                                    ' moves on to the next column.
                                                    LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                                Catch
                                                    Continue For
                                                End Try

                                                ' Nots lines up with NotsArr index for index, as in
                                                ' the horizontal cases, and entry 0 stays a default
                                                ' rectangle.
                                                ReDim Preserve SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(LastNot)

                                                For NotIndex = 1 To LastNot

                                                    Try
                                                        ' The same 1-based track-number test: column index 0
                                                        ' takes only entries marked 1.
                                                        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).TrackNumber = TrackNumber + 1 Then
                                                            NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Ends
                                                            NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Start
                                                            NotLength = NotEnd - NotStart
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Width = CSng(PlateHeight)
                                                            ' Here the entry's Height is its scaled length and
                                                            ' its Width is the column thickness, the reverse of
                                                            ' the horizontal entries.
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Height = CSng(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                                            ' X is copied from the column after OverlapPlateLeft
                                                            ' has run for this track. So each entry shares
                                                            ' whatever X that call left in the record.
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.X = SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.X
                                                            ' Bottom-anchored position: Y is Bottom minus the
                                                            ' scaled Ends. Example: Bottom 800, Scale 2, Start
                                                            ' 50 and Ends 60 give Y 680 and Height 20, covering
                                                            ' 680 to 700, which is 100 to 120 from Bottom.
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Y = CSng(Bottom - (NotEnd * SinglePlateStruct.PlateCoor.Scale))

                                                        End If
                                                    Catch ex13 As Exception

                                                    End Try

                                                Next
                                            End If
                                        Next

                                    ' Raster in BL vertical: odd indexes hang from Top and even
                                    ' ones, track 0 first, stand on Bottom. All of them get their
                                    ' X through OverlapPlateLeft.
                                    Case "Raster"

                                        For TrackNumber = 0 To LastTrackInPlate

                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                NotEnd = 0
                                                NotStart = 0
                                                NotLength = 0
                                            Else
                                                Try
                                                    NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                                    NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                                    NotLength = NotEnd - NotStart
                                                Catch ex1 As Exception
                                                    NotEnd = 0
                                                    NotStart = 0
                                                    NotLength = 0
                                                End Try
                                            End If
                                            XPix = CInt(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                            YPix = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PlateCoor.Scale)
                                            ' True for odd indexes, which are top-anchored here.
                                            If IEEERemainder(Convert.ToDouble(TrackNumber), 2) <> 0 Then

                                                NotStart = CInt(Left + (TrackNumber * PlateHeight))

                                                ' The same OverlapPlateLeft call as in Fixed. Only
                                                ' the Y placement below depends on parity.
                                                OverlapPlateLeft(Row, Plate, SinglePlateStruct.PlateCoor, TrackNumber, Left, Right, PlateHeight, SinglePlateStruct.PlateCoor.Scale, False)

                                                ' Top-anchored: Y is Top + XPix, so the trim comes
                                                ' off the Top end. Example: Top 50, XPix 20 and YPix
                                                ' 600 give Y 70 and Height 580, ending at 650 = Top
                                                ' + YPix.
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Y = CSng(Top + XPix)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Width = CSng(PlateHeight)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Height = CSng(YPix - XPix)

                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                Else
                                                    Try
                                                        LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                                    Catch ex1 As Exception
                                                        Continue For
                                                    End Try

                                                    ReDim Preserve SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(LastNot)

                                                    For NotIndex = 1 To LastNot
                                                        Try
                                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).TrackNumber = TrackNumber + 1 Then
                                                                NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Ends
                                                                NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Start
                                                                NotLength = NotEnd - NotStart
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Width = CSng(PlateHeight)
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Height = CSng(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.X = SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.X
                                                                ' Top-anchored entry: Y is Top plus the scaled
                                                                ' Start. Example: Top 50, Scale 2, Start 50 and Ends
                                                                ' 60 give Y 150 and Height 20, covering 150 to 170.
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Y = CSng(Top + (NotStart * SinglePlateStruct.PlateCoor.Scale))
                                                            End If
                                                        Catch ex13 As Exception
                                                        End Try

                                                    Next
                                                End If

                                            Else
                                                NotStart = CInt(Left + (TrackNumber * PlateHeight))

                                                OverlapPlateLeft(Row, Plate, SinglePlateStruct.PlateCoor, TrackNumber, Left, Right, PlateHeight, SinglePlateStruct.PlateCoor.Scale, False)

                                                ' Even indexes stand on Bottom, the same as every
                                                ' column in BL vertical Fixed.
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Y = CSng(Bottom - YPix)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Width = CSng(PlateHeight)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Height = CSng(YPix - XPix)

                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                Else
                                                    Try
                                                        LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                                    Catch
                                                        Continue For
                                                    End Try

                                                    ReDim Preserve SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(LastNot)

                                                    For NotIndex = 1 To LastNot
                                                        Try
                                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).TrackNumber = TrackNumber + 1 Then
                                                                NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Ends
                                                                NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Start
                                                                NotLength = NotEnd - NotStart
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Width = CSng(PlateHeight)
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Height = CSng(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.X = SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.X
                                                                ' Entries of a bottom-anchored column are measured
                                                                ' up from Bottom using their Ends, as in Fixed.
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Y = CSng(Bottom - (NotEnd * SinglePlateStruct.PlateCoor.Scale))
                                                            End If
                                                        Catch ex13 As Exception
                                                        End Try

                                                    Next
                                                End If
                                            End If
                                        Next

                                End Select

                                ' VerticalTransDefects gets PlateHeight through CInt, so a
                                ' thickness of 12.5 arrives as 12 and 13.5 as 14. The columns
                                ' above used the unrounded value. Bottom is passed where the
                                ' horizontal cases pass PlateBottom.
                                VerticalTransDefects(Row, Plate, Left,
                Right, Top, Bottom, CInt(PlateHeight), Ex)

                            ' BR vertical takes its X through OverlapPlateRight instead of
                            ' OverlapPlateLeft. Fixed columns stand on Bottom. Raster puts even
                            ' indexes on Bottom and odd ones from Top, the same parity as BL
                            ' vertical.
                            Case "BR"
                                ' F-2
                                Left = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Left)
                                Bottom = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Bottom)
                                Right = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Right)
                                Top = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Top)

                                Select Case Scan

                                    ' Fixed in BR vertical: the Y, Width and Height rules are the
                                    ' same as BL vertical Fixed. Only the overlap call differs.
                                    Case "Fixed"

                                        '-*-

                                        '  PlateHeight = Width of track
                                        '  NotEnd = End position of machined notch converted to pixels
                                        '  NotStart = Start position of machined notch for given width converted to pixels
                                        '  NotLength = Length of Notch machined at this point // No longer used in the X direction
                                        '  XPix = Length of tubulars scanned in X direction converted to pixels
                                        '  X = Left side of the plate converted to pixels
                                        '  Y = Bottom side of the plate converted to pixels


                                        For TrackNumber = 0 To LastTrackInPlate

                                            ' No NotsArr means no trim, so the column reaches the
                                            ' full scaled length up from Bottom.
                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                NotEnd = 0
                                                NotStart = 0
                                                NotLength = 0
                                            Else
                                                Try
                                                    NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                                    NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                                    NotLength = NotEnd - NotStart
                                                Catch ex1 As Exception
                                                    NotEnd = 0
                                                    NotStart = 0
                                                    NotLength = 0
                                                End Try
                                            End If
                                            XPix = CInt(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                            YPix = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PlateCoor.Scale)

                                            NotStart = CInt(Right - ((TrackNumber + 1) * PlateHeight))

                                            ' OverlapPlateRight is handed the same arguments
                                            ' OverlapPlateLeft gets in the BL and TL cases: Left,
                                            ' Right, the unrounded PlateHeight and Scale.
                                            OverlapPlateRight(Row, Plate, SinglePlateStruct.PlateCoor, TrackNumber, Left, Right, PlateHeight, SinglePlateStruct.PlateCoor.Scale, False)

                                            ' Bottom-anchored: with Bottom 800, YPix 600 and XPix
                                            ' 20 the column covers 200 to 780.
                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Y = CSng(Bottom - YPix)
                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Width = CSng(PlateHeight)
                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Height = CSng(YPix - XPix)


                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                            Else
                                                Try
                                                    ' A failed count skips this column's entries. The
                                                    ' column rectangle above stays as it is.
                                                    LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                                Catch
                                                    Continue For
                                                End Try

                                                ReDim Preserve SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(LastNot)

                                                For NotIndex = 1 To LastNot
                                                    Try
                                                        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).TrackNumber = TrackNumber + 1 Then
                                                            NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Ends
                                                            NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Start
                                                            NotLength = NotEnd - NotStart
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Width = CSng(PlateHeight)
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Height = CSng(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.X = SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.X
                                                            ' Measured from Bottom using Ends, so an entry with
                                                            ' Ends 60 at Scale 2 starts at Bottom - 120.
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Y = CSng(Bottom - (NotEnd * SinglePlateStruct.PlateCoor.Scale))
                                                        End If
                                                    Catch ex13 As Exception
                                                    End Try

                                                Next
                                            End If
                                        Next

                                    ' Raster in BR vertical: odd indexes are top-anchored and even
                                    ' ones bottom-anchored, all placed across the plate by
                                    ' OverlapPlateRight.
                                    Case "Raster"

                                        For TrackNumber = 0 To LastTrackInPlate

                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                NotEnd = 0
                                                NotStart = 0
                                                NotLength = 0
                                            Else
                                                Try
                                                    NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                                    NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                                    NotLength = NotEnd - NotStart
                                                Catch ex1 As Exception
                                                    NotEnd = 0
                                                    NotStart = 0
                                                    NotLength = 0
                                                End Try
                                            End If
                                            XPix = CInt(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                            YPix = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PlateCoor.Scale)
                                            ' True for odd indexes, which hang from Top here.
                                            If IEEERemainder(Convert.ToDouble(TrackNumber), 2) <> 0 Then

                                                NotStart = CInt(Right - ((TrackNumber + 1) * PlateHeight))

                                                OverlapPlateRight(Row, Plate, SinglePlateStruct.PlateCoor, TrackNumber, Left, Right, PlateHeight, SinglePlateStruct.PlateCoor.Scale, False)

                                                ' Top-anchored: the column starts XPix below Top and
                                                ' reaches Top + YPix.
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Y = CSng(Top + XPix)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Width = CSng(PlateHeight)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Height = CSng(YPix - XPix)

                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                Else
                                                    Try
                                                        LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                                    Catch
                                                        Continue For
                                                    End Try

                                                    ReDim Preserve SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(LastNot)

                                                    For NotIndex = 1 To LastNot
                                                        Try
                                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).TrackNumber = TrackNumber + 1 Then
                                                                NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Ends
                                                                NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Start
                                                                NotLength = NotEnd - NotStart
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Width = CSng(PlateHeight)
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Height = CSng(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.X = SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.X
                                                                ' Top-anchored entries use Start, so Start 50 at
                                                                ' Scale 2 puts Y at Top + 100.
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Y = CSng(Top + (NotStart * SinglePlateStruct.PlateCoor.Scale))
                                                            End If
                                                        Catch ex13 As Exception
                                                        End Try

                                                    Next
                                                End If

                                            Else
                                                NotStart = CInt(Right - ((TrackNumber + 1) * PlateHeight))

                                                OverlapPlateRight(Row, Plate, SinglePlateStruct.PlateCoor, TrackNumber, Left, Right, PlateHeight, SinglePlateStruct.PlateCoor.Scale, False)

                                                ' Even indexes, track 0 among them, stand on Bottom,
                                                ' as in BR vertical Fixed.
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Y = CSng(Bottom - YPix)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Width = CSng(PlateHeight)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Height = CSng(YPix - XPix)

                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                Else
                                                    Try
                                                        LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                                    Catch
                                                        Continue For
                                                    End Try

                                                    ReDim Preserve SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(LastNot)

                                                    For NotIndex = 1 To LastNot
                                                        Try
                                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).TrackNumber = TrackNumber + 1 Then
                                                                NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Ends
                                                                NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Start
                                                                NotLength = NotEnd - NotStart
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Width = CSng(PlateHeight)
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Height = CSng(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.X = SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.X
                                                                ' Bottom-anchored entries use Ends, as in the Fixed
                                                                ' branch.
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Y = CSng(Bottom - (NotEnd * SinglePlateStruct.PlateCoor.Scale))
                                                            End If
                                                        Catch ex13 As Exception
                                                        End Try

                                                    Next
                                                End If
                                            End If
                                        Next

                                End Select
                                ' Same rounding as in BL vertical: the thickness is passed through
                                ' CInt, and Ex holds "BR".
                                VerticalTransDefects(Row, Plate, Left,
                Right, Top, Bottom, CInt(PlateHeight), Ex)


                            ' TL vertical uses OverlapPlateLeft. Fixed columns hang from Top.
                            ' Raster puts even indexes at Top and odd ones on Bottom, the reverse
                            ' of BL vertical.
                            Case "TL"
                                ' F-3
                                Left = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Left)
                                Bottom = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Bottom)
                                Right = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Right)
                                Top = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Top)
                                Select Case Scan

                                    Case "Fixed"

                                        '-*-

                                        '  PlateHeight = Width of track
                                        '  NotEnd = End position of machined notch converted to pixels
                                        '  NotStart = Start position of machined notch for given width converted to pixels
                                        '  NotLength = Length of Notch machined at this point // No longer used in the X direction
                                        '  XPix = Length of tubulars scanned in X direction converted to pixels
                                        '  X = Left side of the plate converted to pixels
                                        '  Y = Bottom side of the plate converted to pixels


                                        For TrackNumber = 0 To LastTrackInPlate

                                            ' No NotsArr means no trim, so the column starts right
                                            ' at Top.
                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                NotEnd = 0
                                                NotStart = 0
                                                NotLength = 0
                                            Else
                                                Try
                                                    NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                                    NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                                    NotLength = NotEnd - NotStart
                                                Catch ex1 As Exception
                                                    NotEnd = 0
                                                    NotStart = 0
                                                    NotLength = 0
                                                End Try
                                            End If
                                            ' The trim shortens the Top end of every Fixed column
                                            ' in this case.
                                            XPix = CInt(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                            YPix = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PlateCoor.Scale)


                                            '*************************************************************
                                            ' This ONLY works for Fixed Scan Type AND First board start at TL
                                            '*************************************************************

                                            NotStart = CInt(Left + (TrackNumber * PlateHeight))

                                            ' The same OverlapPlateLeft call as in BL vertical.
                                            ' What changes in TL is only the Y anchor.
                                            OverlapPlateLeft(Row, Plate, SinglePlateStruct.PlateCoor, TrackNumber, Left, Right, PlateHeight, SinglePlateStruct.PlateCoor.Scale, False)

                                            ' Top-anchored: Y is Top + XPix and the column ends at
                                            ' Top + YPix. Top 50, XPix 20 and YPix 600 give 70 to
                                            ' 650.
                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Y = CSng(Top + XPix)
                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Width = CSng(PlateHeight)
                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Height = CSng(YPix - XPix)

                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                            Else
                                                Try
                                                    ' A failed count skips this column's entries and
                                                    ' moves on to the next column.
                                                    LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                                Catch
                                                    Continue For
                                                End Try

                                                ReDim Preserve SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(LastNot)

                                                For NotIndex = 1 To LastNot
                                                    Try
                                                        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).TrackNumber = TrackNumber + 1 Then
                                                            NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Ends
                                                            NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Start
                                                            NotLength = NotEnd - NotStart
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Width = CSng(PlateHeight)
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Height = CSng(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.X = SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.X
                                                            ' Entries of a top-anchored column are placed from
                                                            ' Top plus their scaled Start.
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Y = CSng(Top + (NotStart * SinglePlateStruct.PlateCoor.Scale))

                                                        End If
                                                    Catch ex13 As Exception
                                                    End Try

                                                Next
                                            End If
                                        Next



                                    ' Raster in TL vertical: odd indexes stand on Bottom and even
                                    ' ones hang from Top.
                                    Case "Raster"

                                        For TrackNumber = 0 To LastTrackInPlate

                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                NotEnd = 0
                                                NotStart = 0
                                                NotLength = 0
                                            Else
                                                Try
                                                    NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                                    NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                                    NotLength = NotEnd - NotStart
                                                Catch ex1 As Exception
                                                    NotEnd = 0
                                                    NotStart = 0
                                                    NotLength = 0
                                                End Try
                                            End If
                                            XPix = CInt(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                            YPix = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PlateCoor.Scale)
                                            ' True for odd indexes, which are bottom-anchored in
                                            ' TL.
                                            If IEEERemainder(Convert.ToDouble(TrackNumber), 2) <> 0 Then

                                                NotStart = CInt(Left + (TrackNumber * PlateHeight))

                                                OverlapPlateLeft(Row, Plate, SinglePlateStruct.PlateCoor, TrackNumber, Left, Right, PlateHeight, SinglePlateStruct.PlateCoor.Scale, False)

                                                ' Bottom-anchored: Y is Bottom - YPix, so the trim
                                                ' comes off the Bottom end.
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Y = CSng(Bottom - YPix)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Width = CSng(PlateHeight)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Height = CSng(YPix - XPix)

                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                Else
                                                    Try
                                                        LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                                    Catch
                                                        Continue For
                                                    End Try

                                                    ReDim Preserve SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(LastNot)

                                                    For NotIndex = 1 To LastNot
                                                        Try
                                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).TrackNumber = TrackNumber + 1 Then
                                                                NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Ends
                                                                NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Start
                                                                NotLength = NotEnd - NotStart
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Width = CSng(PlateHeight)
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Height = CSng(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.X = SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.X
                                                                ' Measured from Bottom using Ends, to match the
                                                                ' bottom-anchored column.
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Y = CSng(Bottom - (NotEnd * SinglePlateStruct.PlateCoor.Scale))
                                                            End If
                                                        Catch ex13 As Exception
                                                        End Try

                                                    Next
                                                End If

                                            Else
                                                NotStart = CInt(Left + (TrackNumber * PlateHeight))

                                                OverlapPlateLeft(Row, Plate, SinglePlateStruct.PlateCoor, TrackNumber, Left, Right, PlateHeight, SinglePlateStruct.PlateCoor.Scale, False)

                                                ' Even indexes, track 0 first, hang from Top, as in
                                                ' TL vertical Fixed.
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Y = CSng(Top + XPix)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Width = CSng(PlateHeight)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Height = CSng(YPix - XPix)

                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                Else
                                                    Try
                                                        LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                                    Catch
                                                        Continue For
                                                    End Try

                                                    ReDim Preserve SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(LastNot)

                                                    For NotIndex = 1 To LastNot
                                                        Try
                                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).TrackNumber = TrackNumber + 1 Then
                                                                NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Ends
                                                                NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Start
                                                                NotLength = NotEnd - NotStart
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Width = CSng(PlateHeight)
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Height = CSng(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.X = SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.X
                                                                ' Top-anchored entries use Start, as in TL vertical
                                                                ' Fixed.
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Y = CSng(Top + (NotStart * SinglePlateStruct.PlateCoor.Scale))
                                                            End If
                                                        Catch ex13 As Exception
                                                        End Try

                                                    Next
                                                End If
                                            End If
                                        Next

                                End Select

                                ' Same rounding of PlateHeight through CInt as the other vertical
                                ' cases, with Ex holding "TL".
                                VerticalTransDefects(Row, Plate, Left,
                Right, Top, Bottom, CInt(PlateHeight), Ex)


                            ' TR vertical uses OverlapPlateRight. Fixed columns hang from Top.
                            ' Raster puts even indexes at Top and odd ones on Bottom, the same
                            ' parity as TL vertical.
                            Case "TR"
                                ' F-4
                                Left = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Left)

                                Bottom = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Bottom)
                                Right = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Right)
                                Top = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Top)
                                Select Case Scan

                                    Case "Fixed"

                                        '-*-

                                        '  PlateHeight = Width of track
                                        '  NotEnd = End position of machined notch converted to pixels
                                        '  NotStart = Start position of machined notch for given width converted to pixels
                                        '  NotLength = Length of Notch machined at this point // No longer used in the X direction
                                        '  XPix = Length of tubulars scanned in X direction converted to pixels
                                        '  X = Left side of the plate converted to pixels
                                        '  Y = Bottom side of the plate converted to pixels


                                        For TrackNumber = 0 To LastTrackInPlate

                                            ' Without a NotsArr the column has no trim and starts
                                            ' right at Top.
                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                NotEnd = 0
                                                NotStart = 0
                                                NotLength = 0
                                            Else
                                                Try
                                                    NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                                    NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                                    NotLength = NotEnd - NotStart
                                                Catch ex1 As Exception
                                                    NotEnd = 0
                                                    NotStart = 0
                                                    NotLength = 0
                                                End Try
                                            End If
                                            XPix = CInt(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                            YPix = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PlateCoor.Scale)

                                            NotStart = CInt(Right - ((TrackNumber + 1) * PlateHeight))

                                            ' The same OverlapPlateRight call as in BR vertical.
                                            ' Only the Y anchor differs.
                                            OverlapPlateRight(Row, Plate, SinglePlateStruct.PlateCoor, TrackNumber, Left, Right, PlateHeight, SinglePlateStruct.PlateCoor.Scale, False)

                                            ' Top-anchored: with Top 50, XPix 20 and YPix 600 the
                                            ' column covers 70 to 650.
                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Y = CSng(Top + XPix)
                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Width = CSng(PlateHeight)
                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Height = CSng(YPix - XPix)

                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                            Else
                                                Try
                                                    ' A failed count skips this column's entries. The
                                                    ' column rectangle above stays as it is.
                                                    LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                                Catch
                                                    Continue For
                                                End Try

                                                ReDim Preserve SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(LastNot)

                                                For NotIndex = 1 To LastNot
                                                    Try
                                                        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).TrackNumber = TrackNumber + 1 Then
                                                            NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Ends
                                                            NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Start
                                                            NotLength = NotEnd - NotStart
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Width = CSng(PlateHeight)
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Height = CSng(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.X = SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.X
                                                            ' Top-anchored entries: Start 50 at Scale 2 puts Y
                                                            ' at Top + 100, with Height equal to the scaled
                                                            ' length.
                                                            SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Y = CSng(Top + (NotStart * SinglePlateStruct.PlateCoor.Scale))
                                                        End If
                                                    Catch ex13 As Exception
                                                    End Try

                                                Next
                                            End If
                                        Next

                                    ' Raster in TR vertical: odd indexes stand on Bottom and even
                                    ' ones hang from Top, all placed across the plate by
                                    ' OverlapPlateRight.
                                    Case "Raster"

                                        For TrackNumber = 0 To LastTrackInPlate

                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                NotEnd = 0
                                                NotStart = 0
                                                NotLength = 0
                                            Else
                                                Try
                                                    NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Ends
                                                    NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(0).Start
                                                    NotLength = NotEnd - NotStart
                                                Catch ex1 As Exception
                                                    NotEnd = 0
                                                    NotStart = 0
                                                    NotLength = 0
                                                End Try
                                            End If
                                            XPix = CInt(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                            YPix = CInt(TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).Length * SinglePlateStruct.PlateCoor.Scale)
                                            ' True for odd indexes, which are bottom-anchored in
                                            ' TR.
                                            If IEEERemainder(Convert.ToDouble(TrackNumber), 2) <> 0 Then

                                                NotStart = CInt(Right - ((TrackNumber + 1) * PlateHeight))

                                                OverlapPlateRight(Row, Plate, SinglePlateStruct.PlateCoor, TrackNumber, Left, Right, PlateHeight, SinglePlateStruct.PlateCoor.Scale, False)

                                                ' Bottom-anchored: the column covers Bottom - YPix
                                                ' to Bottom - XPix.
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Y = CSng(Bottom - YPix)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Width = CSng(PlateHeight)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Height = CSng(YPix - XPix)

                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                Else
                                                    Try
                                                        LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                                    Catch
                                                        Continue For
                                                    End Try

                                                    ReDim Preserve SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(LastNot)

                                                    For NotIndex = 1 To LastNot
                                                        Try
                                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).TrackNumber = TrackNumber + 1 Then
                                                                NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Ends
                                                                NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Start
                                                                NotLength = NotEnd - NotStart
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Width = CSng(PlateHeight)
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Height = CSng(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.X = SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.X
                                                                ' Measured from Bottom using Ends, to match the
                                                                ' bottom-anchored column.
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Y = CSng(Bottom - (NotEnd * SinglePlateStruct.PlateCoor.Scale))
                                                            End If
                                                        Catch ex13 As Exception
                                                        End Try

                                                    Next
                                                End If

                                            Else
                                                NotStart = CInt(Right - ((TrackNumber + 1) * PlateHeight))

                                                OverlapPlateRight(Row, Plate, SinglePlateStruct.PlateCoor, TrackNumber, Left, Right, PlateHeight, SinglePlateStruct.PlateCoor.Scale, False)

                                                ' Even indexes, track 0 among them, hang from Top,
                                                ' as in TR vertical Fixed.
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Y = CSng(Top + XPix)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Width = CSng(PlateHeight)
                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.Height = CSng(YPix - XPix)

                                                If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr Is Nothing Then
                                                Else
                                                    Try
                                                        LastNot = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr.Length - 1
                                                    Catch
                                                        Continue For
                                                    End Try

                                                    ReDim Preserve SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(LastNot)

                                                    For NotIndex = 1 To LastNot
                                                        Try
                                                            If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).TrackNumber = TrackNumber + 1 Then
                                                                NotEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Ends
                                                                NotStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Track(TrackNumber).NotsArr(NotIndex).Start
                                                                NotLength = NotEnd - NotStart
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Width = CSng(PlateHeight)
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Height = CSng(NotLength * SinglePlateStruct.PlateCoor.Scale)
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.X = SinglePlateStruct.PlateCoor.Track(TrackNumber).Rect.X
                                                                ' Top-anchored entries use Start, as in TR vertical
                                                                ' Fixed.
                                                                SinglePlateStruct.PlateCoor.Track(TrackNumber).Nots(NotIndex).Rect.Y = CSng(Top + (NotStart * SinglePlateStruct.PlateCoor.Scale))
                                                            End If
                                                        Catch ex13 As Exception
                                                        End Try

                                                    Next
                                                End If
                                            End If
                                        Next

                                End Select

                                ' Same call as in the other vertical cases, with the thickness
                                ' rounded through CInt and Ex holding "TR".
                                VerticalTransDefects(Row, Plate, Left,
                Right, Top, Bottom, CInt(PlateHeight), Ex)

                        End Select

                End Select

            Catch exc As Exception
                ' Throw with no operand passes on the same exception object and keeps its original
                ' stack trace.
                Throw
            End Try
            ' GC.Collect forces a full collection on every call that gets this far. An exception
            ' passed on from the Try, and the early Exit Sub for a plate with no tracks, never
            ' reach it.
            GC.Collect()
        End Sub

    End Class
