' Turns the defect readings stored for one plate in TankData into drawing rectangles on
' SinglePlateStruct.PriPlate, one rectangle per defect per track. PrimaryFillDefectCoordinates
' takes a 1-based row and plate and reads the plate's orientation, datum corner and scan method.
' For each track it converts every defect's distance into a pixel offset with PriPlate.Scale, and
' its channel into a band offset of DefectWidth. Orientation, datum and scan method, plus track
' parity when the method is Raster, decide which plate or track edges those offsets are measured
' from. The track rectangles, plate dimensions, Scale, DefectWidth and DefectLength in PriPlate
' must be filled before this runs, since every position is computed from them.
Partial Public Class DrawPlate
    Inherits FillGraphicData

    ''' SECTION 11: (Plate Fill: Defect) DO PRIMARY AND SECONDARY PLATE DEFECT COORDINATES
    Private Sub PrimaryFillDefectCoordinates(Row As Integer, Plate As Integer, NoOfTRacks As Integer)

        ' A walks the tracks from 0 to NoOfTRacks inclusive, so a NoOfTRacks of 3 processes four
        ' tracks, 0 through 3.
        Dim A As Integer
        ' D is the defect count of the current track; it sizes both the Defects array and the
        ' inner P loops.
        Dim D As Integer
        Dim P As Integer
        ' Y is an Integer, so each Double expression assigned to it is rounded to the nearest
        ' whole number, halves going to the even neighbour, before it is copied into Rect.Y.
        Dim Y As Integer
        ' PlateWidth is the thickness of the current track's band across the scan direction: its
        ' height on horizontal plates and its width on vertical ones. Only the horizontal
        ' left-edge placements read it, to get from PBottom back up to the band's top.
        Dim PlateWidth As Double

        ' Callers pass 1-based row and plate numbers; both become zero-based indexes here, so Row
        ' 1, Plate 1 reads Row(0).Plates(0).
        Row -= 1
        Plate -= 1

        ' Orientation is compared with "H" and "V" as stored, without case folding, and decides
        ' which of the track's edges are replaced by full plate edges below.
        Dim PlateOrientation As String = TankData.SecTank.Row(Row).Plates(Plate).PlateOrientation
        ' The datum is upper-cased, so a stored "br" still matches "BR". It selects one of four
        ' corner branches per orientation, and a datum other than BR, BL, TL or TR matches none of
        ' them.
        Dim PlateDatum As String = TankData.SecTank.Row(Row).Plates(Plate).TankDatum.ToString
        PlateDatum = PlateDatum.ToUpper()
        ' ScanMethod is matched against "Fixed" and "Raster" exactly as ToString returns them. Any
        ' other text places no defects for any track, although each Defects array is still
        ' resized.
        Dim ScanMethod As String = TankData.SecTank.Row(Row).Plates(Plate).ScanMethod.ToString
        ScanMethod.ToUpper()

        ' DefNum carries the shifted and rounded distance used by the horizontal branches;
        ' vertical branches read the distance into their own Integer DefDis instead, without the
        ' shift.
        Dim DefNum As Integer
        ' DefOS is read once from DefectWidth before the loop and reused as a fixed shift. A
        ' DefectWidth of 5 moves right-edge horizontal rectangles 5 units right and top-down
        ' vertical ones 5 units up.
        Dim DefOS As Double = SinglePlateStruct.PriPlate.DefectWidth

        ' Each pass rebuilds PriPlate.Track(A).Defects from the matching TankData track.
        ' PriPlate.Track must hold at least NoOfTRacks + 1 entries, because it is indexed outside
        ' the Try, unlike the source track.
        For A = 0 To NoOfTRacks

            Try
                ' Any exception while reading the count, such as DefectArr being Nothing or track
                ' A lying past the end of the source Track array, is caught and treated as zero
                ' defects.
                D = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr.Length
            Catch ex As Exception
                ' Zero makes the ReDim below produce an empty array and skips every P loop for
                ' this track.
                D = 0
            End Try


            ' Resizing to D - 1 gives exactly D slots, or an empty array when D is 0. Preserve
            ' keeps rectangles already present up to the new bound, and slots that no branch below
            ' reaches keep those values.
            ReDim Preserve SinglePlateStruct.PriPlate.Track(A).Defects(D - 1)

            ' The band rectangle of this track, built earlier in PriPlate, supplies the four
            ' edges. The examples below use a band with PTop 100 and PBottom 140 on horizontal
            ' plates, and PLeft 200 and PRight 230 on vertical ones.
            Dim PBottom As Integer = SinglePlateStruct.PriPlate.Track(A).Rect.Bottom
            Dim PRight As Integer = SinglePlateStruct.PriPlate.Track(A).Rect.Right
            Dim PLeft As Integer = SinglePlateStruct.PriPlate.Track(A).Rect.Left
            Dim PTop As Integer = SinglePlateStruct.PriPlate.Track(A).Rect.Top

            ' On a horizontal plate defects run along the full plate length, so left and right
            ' come from PlateDimens while top and bottom stay on the track band; vertical plates
            ' swap the roles.
            If PlateOrientation = "H" Then
                PRight = SinglePlateStruct.PriPlate.PlateDimens.Right
                PLeft = SinglePlateStruct.PriPlate.PlateDimens.Left
                ' With PTop 100 and PBottom 140 this is 40; Math.Abs keeps it positive whichever
                ' edge value is larger.
                PlateWidth = Math.Abs(PTop - PBottom)
            ElseIf PlateOrientation = "V" Then
                ' Here the band's left and right stay and top and bottom widen to the plate, so
                ' defects spread along the plate's height.
                PBottom = SinglePlateStruct.PriPlate.PlateDimens.Bottom
                PTop = SinglePlateStruct.PriPlate.PlateDimens.Top
                ' For a band from x 200 to 230 this gives 30.
                PlateWidth = Math.Abs(PRight - PLeft)
            End If

            ' Horizontal placements take one of two shapes. In the right-edge shape X = PRight -
            ' PixDis + DefOS and channel rows stack upward from PBottom. In the left-edge shape X
            ' = PLeft + PixDis - DefectLength and rows stack downward from the top. Each datum and
            ' scan combination below picks one of them.
            If PlateOrientation = "H" Then
                ' With datum BR, Fixed tracks and even Raster tracks use the right-edge shape, and
                ' odd Raster tracks use the left-edge shape.
                If PlateDatum = "BR" Then
                    If ScanMethod = "Fixed" Then
                        For P = 0 To D - 1
                            ' The distance is shifted by 7.5 and rounded by CInt with halves to
                            ' even. A Distance of 20 gives 27.5, which becomes 28, and 21 gives
                            ' 28.5, which also becomes 28.
                            DefNum = CInt(TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Distance + 7.5)
                            Dim Ch As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Channel
                            ' With Scale 2, a DefNum of 28 becomes a PixDis of 56 drawing units
                            ' along the track.
                            Dim PixDis As Double = (DefNum * SinglePlateStruct.PriPlate.Scale)
                            ' Loss and Channel are copied unchanged from the source defect, so the
                            ' PriPlate entry holds the reading alongside its rectangle.
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Loss
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Channel = Ch
                            ' Measured back from the plate's right edge: with PRight 850, PixDis
                            ' 56 and DefOS 5, X is 799, so the rectangle spans 799 to 809 when
                            ' DefectLength is 10.
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.X = (PRight - PixDis) + DefOS
                            ' Channel 1 sits directly on the band's bottom edge, and each higher
                            ' channel sits one DefectWidth above it. With PBottom 140, DefectWidth
                            ' 5 and Ch 3, Y is 125 and the rectangle covers 125 to 130.
                            Y = PBottom - (SinglePlateStruct.PriPlate.DefectWidth * Ch)
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Y = Y
                            ' Horizontal rectangles lie along the track, so DefectLength is their
                            ' width and DefectWidth their height, the reverse of the vertical
                            ' branches.
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Width = SinglePlateStruct.PriPlate.DefectLength
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Height = SinglePlateStruct.PriPlate.DefectWidth
                        Next
                    ElseIf ScanMethod = "Raster" Then
                        ' IEEERemainder(A, 2) is 0 for even A and 1 or -1 for odd A (1 gives 1, 3
                        ' gives -1). This test therefore sends odd-numbered tracks here and even
                        ' ones, including track 0, to the Else.
                        If CInt(Math.IEEERemainder(Convert.ToDouble(A), 2)) <> 0 Then
                            For P = 0 To D - 1
                                DefNum = CInt(TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Distance + 7.5)
                                Dim Ch As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Channel
                                Dim PixDis As Double = (DefNum * SinglePlateStruct.PriPlate.Scale)
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Loss
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Channel = Ch
                                ' Odd Raster tracks under BR use the left-edge shape. With PLeft
                                ' 50, PixDis 56 and DefectLength 10, X is 96, so the rectangle
                                ' ends at PLeft + PixDis.
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.X = (PLeft + PixDis) - SinglePlateStruct.PriPlate.DefectLength
                                ' PBottom - PlateWidth is the band's top edge, so this equals PTop
                                ' + DefectWidth * (Ch - 1) and channel 1 touches the top. With
                                ' PBottom 140, PlateWidth 40, DefOS 5, DefectWidth 5 and Ch 3, Y
                                ' is 110, the same as 100 + 5 * 2.
                                Y = (PBottom - DefOS) - PlateWidth + (SinglePlateStruct.PriPlate.DefectWidth * Ch)
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Y = Y
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Width = SinglePlateStruct.PriPlate.DefectLength
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Height = SinglePlateStruct.PriPlate.DefectWidth
                            Next
                        Else
                            For P = 0 To D - 1
                                DefNum = CInt(TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Distance + 7.5)
                                Dim Ch As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Channel
                                Dim PixDis As Double = (DefNum * SinglePlateStruct.PriPlate.Scale)
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Loss
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Channel = Ch
                                ' Even Raster tracks, track 0 among them, fall back to the same
                                ' right-edge placement the Fixed branch uses.
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.X = (PRight - PixDis) + DefOS
                                Y = PBottom - (SinglePlateStruct.PriPlate.DefectWidth * Ch)
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Y = Y
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Width = SinglePlateStruct.PriPlate.DefectLength
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Height = SinglePlateStruct.PriPlate.DefectWidth
                            Next
                        End If
                    End If
                ElseIf PlateDatum = "BL" Then
                    ' Datum BL mirrors BR: Fixed tracks and even Raster tracks use the left-edge
                    ' shape, and odd Raster tracks use the right-edge one.
                    If ScanMethod = "Fixed" Then
                        For P = 0 To D - 1
                            DefNum = CInt(TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Distance + 7.5)
                            Dim Ch As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Channel
                            Dim PixDis As Double = (DefNum * SinglePlateStruct.PriPlate.Scale)
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Loss
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Channel = Ch
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.X = (PLeft + PixDis) - SinglePlateStruct.PriPlate.DefectLength
                            ' This uses the same top-down channel stacking as the odd BR tracks:
                            ' Ch 1 gives Y equal to PTop, and Ch 4 gives PTop + 3 * DefectWidth.
                            Y = (PBottom - DefOS) - PlateWidth + (SinglePlateStruct.PriPlate.DefectWidth * Ch)
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Y = Y
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Width = SinglePlateStruct.PriPlate.DefectLength
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Height = SinglePlateStruct.PriPlate.DefectWidth
                        Next
                    ElseIf ScanMethod = "Raster" Then
                        ' The parity test matches the one under BR, so tracks 1, 3 and 5 take the
                        ' right-edge placement here.
                        If CInt(Math.IEEERemainder(Convert.ToDouble(A), 2)) <> 0 Then
                            For P = 0 To D - 1
                                DefNum = CInt(TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Distance + 7.5)
                                Dim Ch As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Channel
                                Dim PixDis As Double = (DefNum * SinglePlateStruct.PriPlate.Scale)
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Loss
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Channel = Ch
                                ' With PRight 850, DefNum 40, Scale 2 and DefOS 5, PixDis is 80
                                ' and X is 775.
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.X = (PRight - PixDis) + DefOS
                                Y = PBottom - (SinglePlateStruct.PriPlate.DefectWidth * Ch)
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Y = Y
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Width = SinglePlateStruct.PriPlate.DefectLength
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Height = SinglePlateStruct.PriPlate.DefectWidth
                            Next
                        Else
                            ' Even Raster tracks under BL repeat the Fixed left-edge placement.
                            For P = 0 To D - 1
                                DefNum = CInt(TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Distance + 7.5)
                                Dim Ch As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Channel
                                Dim PixDis As Double = (DefNum * SinglePlateStruct.PriPlate.Scale)
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Loss
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Channel = Ch
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.X = (PLeft + PixDis) - SinglePlateStruct.PriPlate.DefectLength
                                ' Y equals PTop + DefectWidth * (Ch - 1) here for the same reason
                                ' as in the Fixed BL branch.
                                Y = (PBottom - DefOS) - PlateWidth + (SinglePlateStruct.PriPlate.DefectWidth * Ch)
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Y = Y
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Width = SinglePlateStruct.PriPlate.DefectLength
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Height = SinglePlateStruct.PriPlate.DefectWidth
                            Next
                        End If
                    End If
                ElseIf PlateDatum = "TL" Then
                    ' Datum TL places like BL. Fixed and even Raster tracks go from the left edge
                    ' with channels counted down from PTop, and odd Raster tracks go from the
                    ' right edge with channels counted up from PBottom.
                    If ScanMethod = "Fixed" Then
                        For P = 0 To D - 1
                            DefNum = CInt(TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Distance + 7.5)
                            Dim Ch As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Channel
                            Dim PixDis As Double = (DefNum * SinglePlateStruct.PriPlate.Scale)
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Loss
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Channel = Ch
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.X = (PLeft + PixDis) - SinglePlateStruct.PriPlate.DefectLength
                            ' Y is written directly from PTop rather than through PBottom -
                            ' PlateWidth as in the BL branches. Since DefOS equals DefectWidth,
                            ' both give the same row for a band whose Bottom lies below its Top.
                            Y = (PTop + SinglePlateStruct.PriPlate.DefectWidth * (Ch - 1))
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Y = Y
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Width = SinglePlateStruct.PriPlate.DefectLength
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Height = SinglePlateStruct.PriPlate.DefectWidth
                        Next
                    ElseIf ScanMethod = "Raster" Then
                        ' Odd Raster tracks switch to the right-edge shape here.
                        If CInt(Math.IEEERemainder(Convert.ToDouble(A), 2)) <> 0 Then
                            For P = 0 To D - 1
                                DefNum = CInt(TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Distance + 7.5)
                                Dim Ch As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Channel
                                Dim PixDis As Double = (DefNum * SinglePlateStruct.PriPlate.Scale)
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Loss
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Channel = Ch
                                ' A Distance of 0 still yields DefNum 8, because 7.5 rounds to the
                                ' even 8. At Scale 2, PixDis is then 16 and X is PRight - 16 +
                                ' DefOS rather than the plate edge itself.
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.X = (PRight - PixDis) + DefOS
                                Y = PBottom - (SinglePlateStruct.PriPlate.DefectWidth * Ch)
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Y = Y
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Width = SinglePlateStruct.PriPlate.DefectLength
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Height = SinglePlateStruct.PriPlate.DefectWidth
                            Next
                        Else
                            ' Even Raster tracks under TL match the Fixed TL placement.
                            For P = 0 To D - 1
                                DefNum = CInt(TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Distance + 7.5)
                                Dim Ch As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Channel
                                Dim PixDis As Double = (DefNum * SinglePlateStruct.PriPlate.Scale)
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Loss
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Channel = Ch
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.X = (PLeft + PixDis) - SinglePlateStruct.PriPlate.DefectLength
                                ' With PTop 100, DefectWidth 5 and Ch 1, Y is 100, so the first
                                ' channel's rectangle starts on the band's top edge.
                                Y = (PTop + SinglePlateStruct.PriPlate.DefectWidth * (Ch - 1))
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Y = Y
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Width = SinglePlateStruct.PriPlate.DefectLength
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Height = SinglePlateStruct.PriPlate.DefectWidth
                            Next
                        End If
                    End If
                ElseIf PlateDatum = "TR" Then
                    ' Datum TR places like BR: Fixed and even Raster tracks go from the right
                    ' edge, and odd Raster tracks go from the left edge.
                    If ScanMethod = "Fixed" Then
                        For P = 0 To D - 1
                            DefNum = CInt(TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Distance + 7.5)
                            Dim Ch As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Channel
                            Dim PixDis As Double = (DefNum * SinglePlateStruct.PriPlate.Scale)
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Loss
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Channel = Ch
                            ' PRight 850, DefNum 28, Scale 2 and DefOS 5 give X 799, the same as
                            ' under BR for the same reading.
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.X = (PRight - PixDis) + DefOS
                            Y = PBottom - (SinglePlateStruct.PriPlate.DefectWidth * Ch)
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Y = Y
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Width = SinglePlateStruct.PriPlate.DefectLength
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Height = SinglePlateStruct.PriPlate.DefectWidth
                        Next
                    ElseIf ScanMethod = "Raster" Then
                        ' Odd Raster tracks take the left-edge shape; tracks 0, 2 and 4 go to the
                        ' Else.
                        If CInt(Math.IEEERemainder(Convert.ToDouble(A), 2)) <> 0 Then
                            For P = 0 To D - 1
                                DefNum = CInt(TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Distance + 7.5)
                                Dim Ch As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Channel
                                Dim PixDis As Double = (DefNum * SinglePlateStruct.PriPlate.Scale)
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Loss
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Channel = Ch
                                ' X = PLeft + PixDis - DefectLength, so a PixDis of 56 from PLeft
                                ' 50 with DefectLength 10 gives 96.
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.X = (PLeft + PixDis) - SinglePlateStruct.PriPlate.DefectLength
                                ' Here the channel offset is DefectWidth * (Ch - 1), so channel 1
                                ' sits on the top edge.
                                Y = (PTop + SinglePlateStruct.PriPlate.DefectWidth * (Ch - 1))
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Y = Y
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Width = SinglePlateStruct.PriPlate.DefectLength
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Height = SinglePlateStruct.PriPlate.DefectWidth
                            Next
                        Else
                            ' Even Raster tracks under TR reuse the Fixed TR placement.
                            For P = 0 To D - 1
                                DefNum = CInt(TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Distance + 7.5)
                                Dim Ch As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Channel
                                Dim PixDis As Double = (DefNum * SinglePlateStruct.PriPlate.Scale)
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Loss
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Channel = Ch
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.X = (PRight - PixDis) + DefOS
                                ' Channel rows stack upward from PBottom: Ch 2 at PBottom 140 with
                                ' DefectWidth 5 gives Y 130.
                                Y = PBottom - (SinglePlateStruct.PriPlate.DefectWidth * Ch)
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Y = Y
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Width = SinglePlateStruct.PriPlate.DefectLength
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Height = SinglePlateStruct.PriPlate.DefectWidth
                            Next
                        End If
                    End If
                End If

            ElseIf PlateOrientation = "V" Then
                ' Vertical placements also take two shapes. Bottom-up uses X = PLeft + DefectWidth
                ' * (Ch - 1) and Y = PBottom - PixDis - DefectLength. Top-down uses X = PRight -
                ' DefectWidth * Ch and Y = PTop + PixDis - DefOS, with DefectLength added in all
                ' but one branch. Under BR, Fixed and even Raster tracks are bottom-up, and odd
                ' Raster tracks are top-down.
                If PlateDatum = "BR" Then
                    If ScanMethod = "Fixed" Then
                        For P = 0 To D - 1
                            ' The distance is copied into an Integer without the 7.5 shift used on
                            ' horizontal plates. Any fractional part is rounded to nearest, halves
                            ' to even, and a Distance of 40 stays 40.
                            Dim DefDis As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Distance
                            Dim Ch As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Channel
                            Dim PixDis As Double = (DefDis * SinglePlateStruct.PriPlate.Scale)
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Loss
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Channel = Ch
                            ' Channel columns step right from the band's left edge. With PLeft
                            ' 200, DefectWidth 5 and Ch 2, X is 205, and Ch 1 sits on PLeft; a Ch
                            ' of 0 would start one DefectWidth left of the band.
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.X = (PLeft + SinglePlateStruct.PriPlate.DefectWidth * (Ch - 1))
                            ' Distance is measured up from the plate bottom, and the rectangle
                            ' ends at that point. With PBottom 600, PixDis 80 and DefectLength 10,
                            ' Y is 510 and the rectangle covers 510 to 520.
                            Y = (PBottom - PixDis) - SinglePlateStruct.PriPlate.DefectLength
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Y = Y
                            ' Vertical rectangles stand along the track, so DefectWidth becomes
                            ' the width and DefectLength the height.
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Width = SinglePlateStruct.PriPlate.DefectWidth
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Height = SinglePlateStruct.PriPlate.DefectLength
                        Next
                    ElseIf ScanMethod = "Raster" Then
                        ' Odd Raster tracks under BR take the top-down shape, and even ones fall
                        ' to the Else.
                        If CInt(Math.IEEERemainder(Convert.ToDouble(A), 2)) <> 0 Then
                            For P = 0 To D - 1
                                Dim DefDis As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Distance
                                Dim Ch As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Channel
                                Dim PixDis As Double = (DefDis * SinglePlateStruct.PriPlate.Scale)
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Loss
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Channel = Ch
                                ' Channel columns step left from the band's right edge. With
                                ' PRight 230, DefectWidth 5 and Ch 2, X is 220, so Ch 1 ends
                                ' exactly on PRight.
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.X = (PRight - SinglePlateStruct.PriPlate.DefectWidth * Ch)
                                ' Measured down from the plate top: with PTop 0, PixDis 80, DefOS
                                ' 5 and DefectLength 10, Y is 85.
                                Y = (PTop + PixDis) - DefOS + SinglePlateStruct.PriPlate.DefectLength
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Y = Y
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Width = SinglePlateStruct.PriPlate.DefectWidth
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Height = SinglePlateStruct.PriPlate.DefectLength
                            Next
                        Else
                            ' Even Raster tracks repeat the Fixed BR bottom-up placement.
                            For P = 0 To D - 1
                                Dim DefDis As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Distance
                                Dim Ch As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Channel
                                Dim PixDis As Double = (DefDis * SinglePlateStruct.PriPlate.Scale)
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Loss
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Channel = Ch
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.X = (PLeft + SinglePlateStruct.PriPlate.DefectWidth * (Ch - 1))
                                Y = (PBottom - PixDis) - SinglePlateStruct.PriPlate.DefectLength
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Y = Y
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Width = SinglePlateStruct.PriPlate.DefectWidth
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Height = SinglePlateStruct.PriPlate.DefectLength
                            Next
                        End If
                    End If
                ElseIf PlateDatum = "BL" Then
                    ' BL uses the same formulas as BR for Fixed and even Raster tracks
                    ' (bottom-up), and it also sends odd Raster tracks top-down.
                    If ScanMethod = "Fixed" Then
                        For P = 0 To D - 1
                            Dim DefDis As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Distance
                            Dim Ch As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Channel
                            Dim PixDis As Double = (DefDis * SinglePlateStruct.PriPlate.Scale)
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Loss
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Channel = Ch
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.X = (PLeft + SinglePlateStruct.PriPlate.DefectWidth * (Ch - 1))
                            Y = (PBottom - PixDis) - SinglePlateStruct.PriPlate.DefectLength
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Y = Y
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Width = SinglePlateStruct.PriPlate.DefectWidth
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Height = SinglePlateStruct.PriPlate.DefectLength
                        Next
                    ElseIf ScanMethod = "Raster" Then
                        ' Odd Raster tracks under BL take the top-down shape.
                        If CInt(Math.IEEERemainder(Convert.ToDouble(A), 2)) <> 0 Then
                            For P = 0 To D - 1
                                Dim DefDis As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Distance
                                Dim Ch As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Channel
                                Dim PixDis As Double = (DefDis * SinglePlateStruct.PriPlate.Scale)
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Loss
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Channel = Ch
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.X = (PRight - SinglePlateStruct.PriPlate.DefectWidth * Ch)
                                ' Y here is PTop + PixDis - DefOS, with no DefectLength term, so
                                ' PTop 0, PixDis 80 and DefOS 5 give 75.
                                Y = (PTop + PixDis) - DefOS
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Y = Y
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Width = SinglePlateStruct.PriPlate.DefectWidth
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Height = SinglePlateStruct.PriPlate.DefectLength
                            Next
                        Else
                            ' Even Raster tracks under BL keep the bottom-up Fixed placement.
                            For P = 0 To D - 1
                                Dim DefDis As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Distance
                                Dim Ch As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Channel
                                Dim PixDis As Double = (DefDis * SinglePlateStruct.PriPlate.Scale)
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Loss
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Channel = Ch
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.X = (PLeft + SinglePlateStruct.PriPlate.DefectWidth * (Ch - 1))
                                Y = (PBottom - PixDis) - SinglePlateStruct.PriPlate.DefectLength
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Y = Y
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Width = SinglePlateStruct.PriPlate.DefectWidth
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Height = SinglePlateStruct.PriPlate.DefectLength
                            Next
                        End If
                    End If

                ElseIf PlateDatum = "TL" Then
                    ' Datum TL reverses BR and BL: Fixed and even Raster tracks are top-down, and
                    ' odd Raster tracks are bottom-up.
                    If ScanMethod = "Fixed" Then
                        For P = 0 To D - 1
                            Dim DefDis As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Distance
                            Dim Ch As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Channel
                            Dim PixDis As Double = (DefDis * SinglePlateStruct.PriPlate.Scale)
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Loss
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Channel = Ch
                            ' For Ch 3 with PRight 230 and DefectWidth 5, X is 215 and the column
                            ' spans 215 to 220.
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.X = (PRight - SinglePlateStruct.PriPlate.DefectWidth * Ch)
                            ' A Distance of 0 puts Y at PTop - DefOS + DefectLength, so with DefOS
                            ' 5 and DefectLength 10 the rectangle starts 5 units below the plate
                            ' top.
                            Y = (PTop + PixDis) - DefOS + SinglePlateStruct.PriPlate.DefectLength
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Y = Y
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Width = SinglePlateStruct.PriPlate.DefectWidth
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Height = SinglePlateStruct.PriPlate.DefectLength
                        Next
                    ElseIf ScanMethod = "Raster" Then
                        ' Odd Raster tracks under TL switch to bottom-up.
                        If CInt(Math.IEEERemainder(Convert.ToDouble(A), 2)) <> 0 Then
                            For P = 0 To D - 1
                                Dim DefDis As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Distance
                                Dim Ch As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Channel
                                Dim PixDis As Double = (DefDis * SinglePlateStruct.PriPlate.Scale)
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Loss
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Channel = Ch
                                ' Ch 1 here sits on PLeft, the opposite side from the Fixed TL
                                ' columns, which are counted from PRight.
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.X = (PLeft + SinglePlateStruct.PriPlate.DefectWidth * (Ch - 1))
                                Y = (PBottom - PixDis) - SinglePlateStruct.PriPlate.DefectLength
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Y = Y
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Width = SinglePlateStruct.PriPlate.DefectWidth
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Height = SinglePlateStruct.PriPlate.DefectLength
                            Next
                        Else
                            ' Even Raster tracks keep the Fixed TL top-down placement.
                            For P = 0 To D - 1
                                Dim DefDis As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Distance
                                Dim Ch As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Channel
                                Dim PixDis As Double = (DefDis * SinglePlateStruct.PriPlate.Scale)
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Loss
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Channel = Ch
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.X = (PRight - SinglePlateStruct.PriPlate.DefectWidth * Ch)
                                Y = (PTop + PixDis) - DefOS + SinglePlateStruct.PriPlate.DefectLength
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Y = Y
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Width = SinglePlateStruct.PriPlate.DefectWidth
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Height = SinglePlateStruct.PriPlate.DefectLength
                            Next
                        End If
                    End If

                ElseIf PlateDatum = "TR" Then
                    ' TR uses the same formulas as TL for every scan method and parity.
                    If ScanMethod = "Fixed" Then
                        For P = 0 To D - 1
                            Dim DefDis As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Distance
                            Dim Ch As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Channel
                            Dim PixDis As Double = (DefDis * SinglePlateStruct.PriPlate.Scale)
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Loss
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Channel = Ch
                            ' Columns are counted from the right edge, so Ch 1 gives X = PRight -
                            ' DefectWidth.
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.X = (PRight - SinglePlateStruct.PriPlate.DefectWidth * Ch)
                            Y = (PTop + PixDis) - DefOS + SinglePlateStruct.PriPlate.DefectLength
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Y = Y
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Width = SinglePlateStruct.PriPlate.DefectWidth
                            SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Height = SinglePlateStruct.PriPlate.DefectLength
                        Next
                    ElseIf ScanMethod = "Raster" Then
                        ' Odd Raster tracks under TR go bottom-up.
                        If CInt(Math.IEEERemainder(Convert.ToDouble(A), 2)) <> 0 Then
                            For P = 0 To D - 1
                                Dim DefDis As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Distance
                                Dim Ch As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Channel
                                Dim PixDis As Double = (DefDis * SinglePlateStruct.PriPlate.Scale)
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Loss
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Channel = Ch
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.X = (PLeft + SinglePlateStruct.PriPlate.DefectWidth * (Ch - 1))
                                ' With PBottom 600, PixDis 120 and DefectLength 10, Y is 470.
                                Y = (PBottom - PixDis) - SinglePlateStruct.PriPlate.DefectLength
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Y = Y
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Width = SinglePlateStruct.PriPlate.DefectWidth
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Height = SinglePlateStruct.PriPlate.DefectLength
                            Next
                        Else
                            ' Even Raster tracks under TR return to the top-down Fixed placement.
                            For P = 0 To D - 1
                                Dim DefDis As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Distance
                                Dim Ch As Integer = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Channel
                                Dim PixDis As Double = (DefDis * SinglePlateStruct.PriPlate.Scale)
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Loss = TankData.SecTank.Row(Row).Plates(Plate).Track(A).DefectArr(P).Loss
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Channel = Ch
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.X = (PRight - SinglePlateStruct.PriPlate.DefectWidth * Ch)
                                ' With PTop 0, PixDis 120, DefOS 5 and DefectLength 10, Y is 125.
                                Y = (PTop + PixDis) - DefOS + SinglePlateStruct.PriPlate.DefectLength
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Y = Y
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Width = SinglePlateStruct.PriPlate.DefectWidth
                                SinglePlateStruct.PriPlate.Track(A).Defects(P).Rect.Height = SinglePlateStruct.PriPlate.DefectLength
                            Next
                        End If
                    End If
                End If
            End If
        Next

        ' Forces a garbage collection after all tracks are filled; it does not change the stored
        ' rectangles.
        GC.Collect()

    End Sub

End Class
