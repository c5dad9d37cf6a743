' Turns the defect records of one plate in TankData into drawing rectangles stored in
' SinglePlateStruct.PlateCoor.Track(l).Defects, one rectangle per recorded defect, each carrying
' its Loss and Channel. The placement is picked in four steps: plate orientation ("H" or "V"),
' tank datum corner ("BR", "BL", "TL" or "TR"), scan method ("Fixed" or "Raster", where Raster
' treats odd and even tracks differently), and Common.CommonAtt.MachineUsed, which moves channels
' by one cell. Distances are multiplied by PlateCoor.Scale and placed along the plate's length,
' while channels are stacked across the track band in steps of PlateCoor.DefectWidth. PlateCoor's
' track rectangles, PlateDimens, Scale, DefectWidth and DefectLength must already be set before
' the call, because every position is measured from them.
Imports System.Drawing.Text
Imports System.Windows.Forms

Partial Public Class DrawPlate
    Inherits FillGraphicData

    ''' <summary>
    ''' Row and Plate arrive 1-based and NoOfTRacks is the last track index, not a count, so tracks
    ''' 0 through NoOfTRacks are all processed. Results are written into the shared
    ''' SinglePlateStruct.PlateCoor and not returned.
    ''' </summary>
    Private Sub FillDefectCoordinates(ByVal Row As Integer, ByVal Plate As Integer, ByVal NoOfTRacks As Integer)
        Dim l, n As Integer
        ' Turns the 1-based Row and Plate into the 0-based indexes used by
        ' TankData.Tank.Row(...).Plates(...).
        Row = Row - 1
        Plate = Plate - 1

        ' Only "H" and "V" produce rectangles. For any other value the Defects arrays are still
        ' resized, but their entries keep whatever values they already held.
        Dim orientation As String = TankData.Tank.Row(Row).Plates(Plate).PlateOrientation
        ' The datum is compared below with exact, case-sensitive text ("BR", "BL", "TL", "TR"). A
        ' value matching none of these leaves the track's rectangles unset.
        Dim tankdatum As String = TankData.Tank.Row(Row).Plates(Plate).TankDatum.ToString
        tankdatum.ToUpper()
        ' ScanMethod is matched below only against "Fixed" and "Raster", with exact case. Any
        ' other text skips placement for the track.
        Dim ScanMethod As String = TankData.Tank.Row(Row).Plates(Plate).ScanMethod.ToString()
        ScanMethod.ToUpper()

        Dim sPC As New SinglePlateStruct
        Dim i As Integer
        ' Xcorrd stays 0 throughout this method, so every "+ Xcorrd" or "- Xcorrd" term below adds
        ' nothing. Ycorrd is changed only by the custom datum compensation.
        Dim Xcorrd As Double = 0
        Dim Ycorrd As Double = 0
        Dim Channel As Integer
        Dim TkDatmCorrd As Double
        Dim DefectYCorrd As Double
        ' for compensating for custom datum
        If TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset > 0 And Common.CommonAtt.MachineUsed <> 0 Then
            ' Turns the offset into a count of defect cells. For example, an offset of 30 with
            ' DefectWidthinMM_3D of 10 gives 3 cells. With DefectWidth of 4 drawing units, Ycorrd
            ' becomes -12. The branches below then subtract or add Ycorrd, which moves every
            ' channel cell by 12 units.
            Dim compDatm As Double = TankData.Tank.Row(Row).Plates(Plate).FloormapDataWidthOffset / Common.CommonAtt.DefectWidthinMM_3D
            Ycorrd -= compDatm * SinglePlateStruct.PlateCoor.DefectWidth
        End If

        ' The loop is inclusive, so NoOfTRacks = 3 visits tracks 0, 1, 2 and 3.
        For l = 0 To NoOfTRacks
            ' A missing track, a missing DefectArr or any other error while reading the length
            ' counts as zero defects. The track is then resized to an empty array and skipped by
            ' the inner loops.
            Try
                If Not (TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr Is Nothing) Then
                    n = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr.Length
                Else
                    n = 0
                End If
            Catch ex As Exception
                n = 0
            End Try

            ' Sizes the output array to exactly n entries. When n = 0, ReDim to -1 gives a
            ' zero-length array. Preserve keeps earlier entries up to the new size, and each kept
            ' entry is overwritten by the loops below whenever a branch matches.
            ReDim Preserve SinglePlateStruct.PlateCoor.Track(l).Defects(n - 1)
            ' Starts from the track's own band. The orientation step below then widens one axis to
            ' the whole plate.
            Dim Bottom As Integer = SinglePlateStruct.PlateCoor.Track(l).Rect.Bottom
            Dim Top As Integer = SinglePlateStruct.PlateCoor.Track(l).Rect.Top
            Dim Right As Integer = SinglePlateStruct.PlateCoor.Track(l).Rect.Right
            Dim Left As Integer = SinglePlateStruct.PlateCoor.Track(l).Rect.Left
            Dim DefectHeight As Double
            ' Horizontal plates keep the track's Top and Bottom but stretch Left and Right to the
            ' plate edges, so distances run along X over the full plate width. DefectHeight
            ' becomes the band's thickness in Y.
            If orientation = "H" Then
                Right = SinglePlateStruct.PlateCoor.PlateDimens.Right
                Left = SinglePlateStruct.PlateCoor.PlateDimens.Left
                DefectHeight = Math.Abs(Top - Bottom)
            ElseIf orientation = "V" Then
                Bottom = SinglePlateStruct.PlateCoor.PlateDimens.Bottom
                Top = SinglePlateStruct.PlateCoor.PlateDimens.Top
                DefectHeight = Math.Abs(Right - Left)
            End If

            ' TkDatm is an Integer, so each Double assigned to it below is rounded to the nearest
            ' whole number, with halves going to the even neighbour (182.5 becomes 182). The same
            ' rounding does not happen where DefectYCorrd, a Double, is used instead.
            Dim TkDatm As Integer = 0
            Dim Channel_2 As Integer = 0
            Dim TmpTkDatmCorrd As Double = 0
            ' In every horizontal branch, 7.5 is added to the recorded distance before scaling.
            ' The distance sets X, the channel sets Y, and each rectangle is DefectLength wide and
            ' DefectWidth high.
            If orientation = "H" Then
                ' Bottom-right datum: distances are measured leftwards from the plate's right
                ' edge, and channels are stacked upwards from the band's Bottom.
                If tankdatum = "BR" Then
                    If ScanMethod = "Fixed" Then

                        For i = 0 To n - 1
                            ' The sum is stored in an Integer, so it is rounded. For example,
                            ' Distance 100 gives 107.5, which rounds to 108, and Distance 101
                            ' gives 108.5, which also rounds to 108.
                            Dim TmpCorrd As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Distance + 7.5
                            Channel_2 = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Channel
                            TmpTkDatmCorrd = TmpCorrd * SinglePlateStruct.PlateCoor.Scale
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Loss
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Channel = Channel_2
                            ' Worked example: TmpCorrd 108 with Scale 0.5 gives 54, so with Right
                            ' = 600 the rectangle's left side sits at X = 546.
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Right - TmpTkDatmCorrd + Xcorrd
                            ' Machine 0 places channel n one cell lower than other machines do.
                            ' For example, with Bottom 140, DefectWidth 5 and channel 3, machine 0
                            ' gives Y = 125 and others give 120. If Ycorrd is -12, these become
                            ' 137 and 132.
                            If Common.CommonAtt.MachineUsed = 0 Then
                                DefectYCorrd = Bottom - SinglePlateStruct.PlateCoor.DefectWidth * Channel_2 - Ycorrd
                            Else
                                DefectYCorrd = Bottom - SinglePlateStruct.PlateCoor.DefectWidth * (Channel_2 + 1) - Ycorrd
                            End If
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Y = DefectYCorrd

                            ' The width along the scan comes from DefectLength and the height
                            ' across channels from DefectWidth. This is the reverse of the
                            ' vertical branches.
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                        Next

                    ElseIf ScanMethod = "Raster" Then
                        ' Math.IEEERemainder(l, 2) returns 0 for even l and 1 or -1 for odd l (1
                        ' gives 1, 3 gives -1). Any nonzero Double converts to True, so this
                        ' branch handles odd tracks and Else handles even tracks, 0 included.
                        If Math.IEEERemainder(l, 2) Then
                            For i = 0 To n - 1
                                Dim TmpCorrd As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Distance + 7.5
                                Channel_2 = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Channel
                                TmpTkDatmCorrd = TmpCorrd * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Loss
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Channel = Channel_2
                                ' Odd raster tracks measure from the left edge. Subtracting
                                ' DefectLength makes the rectangle end at the scaled distance. For
                                ' example, Left 40 and a scaled distance of 54 with DefectLength 8
                                ' give X = 86, covering 86 to 94.
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Left + TmpTkDatmCorrd - SinglePlateStruct.PlateCoor.DefectLength - Xcorrd

                                If Common.CommonAtt.MachineUsed = 0 Then
                                    ' The Y rule matches the Fixed case above, but here the result
                                    ' goes through the Integer TkDatm and is rounded before it is
                                    ' stored.
                                    TkDatm = Bottom - SinglePlateStruct.PlateCoor.DefectWidth * Channel_2 - Ycorrd
                                Else
                                    TkDatm = Bottom - SinglePlateStruct.PlateCoor.DefectWidth * (Channel_2 + 1) - Ycorrd
                                End If
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Y = TkDatm

                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                            Next
                        Else
                            ' Even raster tracks run the same way as BR Fixed: X is measured back
                            ' from Right and Y is stacked up from Bottom.
                            For i = 0 To n - 1
                                Dim TmpCorrd As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Distance + 7.5
                                Channel_2 = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Channel
                                TmpTkDatmCorrd = TmpCorrd * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Loss
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Channel = Channel_2
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Right - TmpTkDatmCorrd + Xcorrd
                                If Common.CommonAtt.MachineUsed = 0 Then
                                    TkDatm = Bottom - SinglePlateStruct.PlateCoor.DefectWidth * Channel_2 - Ycorrd
                                Else
                                    TkDatm = Bottom - SinglePlateStruct.PlateCoor.DefectWidth * (Channel_2 + 1) - Ycorrd
                                End If
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Y = TkDatm

                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                            Next
                        End If
                    End If

                ElseIf tankdatum = "BL" Then
                    ' Bottom-left datum, fixed scan: distances are measured rightwards from Left,
                    ' and channels are stacked downwards starting at the band's top edge.
                    If ScanMethod = "Fixed" Then

                        For i = 0 To n - 1
                            Dim TmpCorrd As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Distance + 7.5
                            Channel_2 = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Channel
                            TmpTkDatmCorrd = TmpCorrd * SinglePlateStruct.PlateCoor.Scale
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Loss
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Channel = Channel_2
                            ' The rectangle ends at the scaled distance from Left, so its right
                            ' side is at Left plus the scaled distance.
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Left + TmpTkDatmCorrd - SinglePlateStruct.PlateCoor.DefectLength - Xcorrd

                            If Common.CommonAtt.MachineUsed = 0 Then
                                ' Bottom minus DefectHeight gives the band's Top. For example, Top
                                ' 100, Bottom 140, DefectWidth 5 and channel 2 give Y = 140 - 40 +
                                ' 10 = 110. Both MachineUsed cases use this same formula, and
                                ' Ycorrd is added here, so a negative compensation moves cells up.
                                TkDatm = Bottom - DefectHeight + SinglePlateStruct.PlateCoor.DefectWidth * Channel_2 + Ycorrd
                            Else
                                TkDatm = Bottom - DefectHeight + SinglePlateStruct.PlateCoor.DefectWidth * Channel_2 + Ycorrd
                            End If
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Y = TkDatm

                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                        Next
                    ElseIf ScanMethod = "Raster" Then
                        ' Odd raster tracks with the BL datum use the BR rules: X is measured back
                        ' from Right and channels rise from Bottom, with the one-cell machine
                        ' offset.
                        If Math.IEEERemainder(l, 2) Then
                            For i = 0 To n - 1
                                Dim TmpCorrd As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Distance + 7.5
                                Channel_2 = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Channel
                                TmpTkDatmCorrd = TmpCorrd * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Loss
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Channel = Channel_2
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Right - TmpTkDatmCorrd + Xcorrd

                                If Common.CommonAtt.MachineUsed = 0 Then
                                    TkDatm = Bottom - SinglePlateStruct.PlateCoor.DefectWidth * Channel_2 - Ycorrd
                                Else
                                    TkDatm = Bottom - SinglePlateStruct.PlateCoor.DefectWidth * (Channel_2 + 1) - Ycorrd
                                End If
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Y = TkDatm

                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                            Next
                        Else
                            ' Even raster tracks with the BL datum repeat BL Fixed: X is measured
                            ' from Left and channels go down from the band top, the same for both
                            ' machines.
                            For i = 0 To n - 1
                                Dim TmpCorrd As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Distance + 7.5
                                Channel_2 = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Channel
                                TmpTkDatmCorrd = TmpCorrd * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Loss
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Channel = Channel_2
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Left + TmpTkDatmCorrd - SinglePlateStruct.PlateCoor.DefectLength - Xcorrd
                                If Common.CommonAtt.MachineUsed = 0 Then
                                    TkDatm = Bottom - DefectHeight + SinglePlateStruct.PlateCoor.DefectWidth * Channel_2 + Ycorrd
                                Else
                                    TkDatm = Bottom - DefectHeight + SinglePlateStruct.PlateCoor.DefectWidth * Channel_2 + Ycorrd
                                End If
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Y = TkDatm

                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                            Next
                        End If
                    End If
                ElseIf tankdatum = "TL" Then
                    ' Top-left datum, fixed scan: X is measured from Left as in BL, and channels
                    ' are stacked downwards from the band's Top.
                    If ScanMethod = "Fixed" Then

                        For i = 0 To n - 1
                            Dim TmpCorrd As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Distance + 7.5
                            Channel_2 = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Channel
                            TmpTkDatmCorrd = TmpCorrd * SinglePlateStruct.PlateCoor.Scale
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Loss
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Channel = Channel_2
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Left + TmpTkDatmCorrd - SinglePlateStruct.PlateCoor.DefectLength - Xcorrd

                            If Common.CommonAtt.MachineUsed = 0 Then
                                ' Machine 0 puts channel 1 flush on Top, and other machines put
                                ' channel 0 there. For example, with Top 100, DefectWidth 5 and
                                ' channel 3, machine 0 gives 110 and others give 115.
                                TkDatm = Top + SinglePlateStruct.PlateCoor.DefectWidth * (Channel_2 - 1) + Ycorrd
                            Else
                                TkDatm = Top + SinglePlateStruct.PlateCoor.DefectWidth * Channel_2 + Ycorrd
                            End If
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Y = TkDatm

                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                        Next

                    ElseIf ScanMethod = "Raster" Then
                        ' Odd raster tracks with the TL datum use the BR layout: X is measured
                        ' back from Right and channels rise from Bottom.
                        If Math.IEEERemainder(l, 2) Then
                            For i = 0 To n - 1
                                Dim TmpCorrd As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Distance + 7.5
                                Channel_2 = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Channel
                                TmpTkDatmCorrd = TmpCorrd * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Loss
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Channel = Channel_2
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Right - TmpTkDatmCorrd + Xcorrd
                                If Common.CommonAtt.MachineUsed = 0 Then
                                    TkDatm = Bottom - SinglePlateStruct.PlateCoor.DefectWidth * Channel_2 - Ycorrd
                                Else
                                    TkDatm = Bottom - SinglePlateStruct.PlateCoor.DefectWidth * (Channel_2 + 1) - Ycorrd
                                End If
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Y = TkDatm

                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                            Next
                        Else
                            ' Even raster tracks with the TL datum repeat TL Fixed, with X
                            ' measured from Left and channels going down from Top.
                            For i = 0 To n - 1
                                Dim TmpCorrd As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Distance + 7.5
                                Channel_2 = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Channel
                                TmpTkDatmCorrd = TmpCorrd * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Loss
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Channel = Channel_2
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Left + TmpTkDatmCorrd - SinglePlateStruct.PlateCoor.DefectLength - Xcorrd
                                If Common.CommonAtt.MachineUsed = 0 Then
                                    TkDatm = Top + SinglePlateStruct.PlateCoor.DefectWidth * (Channel_2 - 1) + Ycorrd
                                Else
                                    TkDatm = Top + SinglePlateStruct.PlateCoor.DefectWidth * Channel_2 + Ycorrd
                                End If
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Y = TkDatm

                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                            Next
                        End If
                    End If
                ElseIf tankdatum = "TR" Then
                    ' Top-right datum, fixed scan: the layout matches BR Fixed, with X measured
                    ' back from Right and channels stacked up from Bottom. Here the result passes
                    ' through the rounded Integer TkDatm.
                    If ScanMethod = "Fixed" Then

                        For i = 0 To n - 1
                            Dim TmpCorrd As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Distance + 7.5
                            Channel_2 = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Channel
                            TmpTkDatmCorrd = TmpCorrd * SinglePlateStruct.PlateCoor.Scale
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Loss
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Channel = Channel_2
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Right - TmpTkDatmCorrd + Xcorrd

                            If Common.CommonAtt.MachineUsed = 0 Then
                                TkDatm = Bottom - SinglePlateStruct.PlateCoor.DefectWidth * Channel_2 - Ycorrd
                            Else
                                TkDatm = Bottom - SinglePlateStruct.PlateCoor.DefectWidth * (Channel_2 + 1) - Ycorrd
                            End If
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Y = TkDatm

                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                        Next

                    ElseIf ScanMethod = "Raster" Then
                        ' The odd and even roles are the reverse of the TL raster case: here odd
                        ' tracks go from Left and Top, and even tracks go from Right and Bottom.
                        If Math.IEEERemainder(l, 2) Then
                            For i = 0 To n - 1
                                Dim TmpCorrd As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Distance + 7.5
                                Channel_2 = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Channel
                                TmpTkDatmCorrd = TmpCorrd * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Loss
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Channel = Channel_2
                                ' Odd tracks measure from the left edge and stack channels down
                                ' from Top as in TL Fixed: channel 1 on machine 0, or channel 0 on
                                ' other machines, lies flush on Top.
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Left + TmpTkDatmCorrd - SinglePlateStruct.PlateCoor.DefectLength - Xcorrd
                                If Common.CommonAtt.MachineUsed = 0 Then
                                    TkDatm = Top + SinglePlateStruct.PlateCoor.DefectWidth * (Channel_2 - 1) + Ycorrd
                                Else
                                    TkDatm = Top + SinglePlateStruct.PlateCoor.DefectWidth * Channel_2 + Ycorrd
                                End If
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Y = TkDatm

                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                            Next
                        Else
                            ' Even raster tracks with the TR datum repeat TR Fixed: X is measured
                            ' back from Right and channels rise from Bottom.
                            For i = 0 To n - 1
                                Dim TmpCorrd As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Distance + 7.5
                                Channel_2 = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Channel
                                TmpTkDatmCorrd = TmpCorrd * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Loss
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Channel = Channel_2
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Right - TmpTkDatmCorrd + Xcorrd
                                If Common.CommonAtt.MachineUsed = 0 Then
                                    TkDatm = Bottom - SinglePlateStruct.PlateCoor.DefectWidth * Channel_2 - Ycorrd
                                Else
                                    TkDatm = Bottom - SinglePlateStruct.PlateCoor.DefectWidth * (Channel_2 + 1) - Ycorrd
                                End If
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Y = TkDatm

                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                            Next
                        End If
                    End If
                End If
            ElseIf orientation = "V" Then
                ' Vertical plates swap the axes: channels are stacked along X and the scaled
                ' distance sets Y. Bottom-right datum, fixed scan: channels are counted from Left
                ' and distances run upwards from Bottom.
                If tankdatum = "BR" Then
                    If ScanMethod = "Fixed" Then

                        For i = 0 To n - 1
                            ' Unlike the horizontal branches, no 7.5 is added here. The recorded
                            ' distance is only converted to an Integer and then scaled.
                            Dim TmpCorrd As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Distance
                            Channel_2 = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Channel
                            TmpTkDatmCorrd = TmpCorrd * SinglePlateStruct.PlateCoor.Scale
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Loss
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Channel = Channel_2
                            ' Ycorrd is added to X here because the channel axis is X on vertical
                            ' plates. For example, with Left 50, DefectWidth 5 and channel 3,
                            ' machine 0 gives X = 60 and others give 65.
                            If Common.CommonAtt.MachineUsed = 0 Then
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Left + SinglePlateStruct.PlateCoor.DefectWidth * (Channel_2 - 1) + Ycorrd
                            Else
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Left + SinglePlateStruct.PlateCoor.DefectWidth * Channel_2 + Ycorrd
                            End If
                            ' The rectangle ends exactly at the scaled distance above Bottom. For
                            ' example, Bottom 400, Distance 100, Scale 0.5 and DefectLength 8 give
                            ' Y = 342, covering 342 to 350.
                            TkDatm = Bottom - TmpTkDatmCorrd - SinglePlateStruct.PlateCoor.DefectLength + Xcorrd
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Y = TkDatm

                            ' Width and height are swapped compared with the horizontal case, so
                            ' each cell is DefectWidth across the channels and DefectLength along
                            ' the scan.
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectWidth
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectLength
                        Next
                    ElseIf ScanMethod = "Raster" Then
                        ' Odd raster tracks on vertical BR plates count channels back from Right
                        ' and measure distances down from Top.
                        If Math.IEEERemainder(l, 2) Then
                            For i = 0 To n - 1
                                Dim TmpCorrd As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Distance
                                Channel_2 = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Channel
                                TmpTkDatmCorrd = TmpCorrd * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Loss
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Channel = Channel_2

                                If Common.CommonAtt.MachineUsed = 0 Then
                                    ' For example, Right 90, DefectWidth 5 and channel 3 give X =
                                    ' 75 on machine 0 and 70 on other machines. Ycorrd is
                                    ' subtracted here, the opposite sign from the Left-based
                                    ' branches.
                                    SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Right - SinglePlateStruct.PlateCoor.DefectWidth * Channel_2 - Ycorrd
                                Else
                                    SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Right - SinglePlateStruct.PlateCoor.DefectWidth * (Channel_2 + 1) - Ycorrd
                                End If
                                ' The rectangle starts at the scaled distance below Top. For
                                ' example, Top 20 and a scaled distance of 50 give Y = 70.
                                TkDatm = Top + TmpTkDatmCorrd - Xcorrd

                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Y = TkDatm

                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectWidth
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectLength
                            Next
                        Else
                            ' Even raster tracks on vertical BR plates use the machine 0 channel
                            ' formula for every MachineUsed value, since this loop has no machine
                            ' test.
                            For i = 0 To n - 1
                                Dim TmpCorrd As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Distance
                                Channel_2 = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Channel
                                TmpTkDatmCorrd = TmpCorrd * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Loss
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Channel = Channel_2
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Left + SinglePlateStruct.PlateCoor.DefectWidth * (Channel_2 - 1) + Ycorrd

                                TkDatm = Bottom - TmpTkDatmCorrd - SinglePlateStruct.PlateCoor.DefectLength + Xcorrd

                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Y = TkDatm

                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectWidth
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectLength
                            Next
                        End If
                    End If
                ElseIf tankdatum = "BL" Then
                    ' Bottom-left datum on vertical plates: the fixed scan places cells exactly as
                    ' the vertical BR fixed case does, with channels from Left and distances up
                    ' from Bottom.
                    If ScanMethod = "Fixed" Then

                        For i = 0 To n - 1
                            Dim TmpCorrd As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Distance
                            Channel_2 = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Channel
                            TmpTkDatmCorrd = TmpCorrd * SinglePlateStruct.PlateCoor.Scale
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Loss
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Channel = Channel_2
                            If Common.CommonAtt.MachineUsed = 0 Then
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Left + SinglePlateStruct.PlateCoor.DefectWidth * (Channel_2 - 1) + Ycorrd
                            Else
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Left + SinglePlateStruct.PlateCoor.DefectWidth * Channel_2 + Ycorrd
                            End If
                            TkDatm = Bottom - TmpTkDatmCorrd - SinglePlateStruct.PlateCoor.DefectLength + Xcorrd
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Y = TkDatm

                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectWidth
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectLength
                        Next
                    ElseIf ScanMethod = "Raster" Then
                        ' Odd raster tracks: channels are counted back from Right and distances
                        ' run down from Top, with the same machine offsets as vertical BR.
                        If Math.IEEERemainder(l, 2) Then
                            For i = 0 To n - 1
                                Dim TmpCorrd As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Distance
                                Channel_2 = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Channel
                                TmpTkDatmCorrd = TmpCorrd * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Loss
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Channel = Channel_2

                                If Common.CommonAtt.MachineUsed = 0 Then
                                    SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Right - SinglePlateStruct.PlateCoor.DefectWidth * Channel_2 - Ycorrd
                                Else
                                    SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Right - SinglePlateStruct.PlateCoor.DefectWidth * (Channel_2 + 1) - Ycorrd
                                End If
                                TkDatm = Top + TmpTkDatmCorrd - Xcorrd
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Y = TkDatm

                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectWidth
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectLength
                            Next
                        Else
                            ' Even raster tracks: channels from Left and distances up from Bottom.
                            ' Unlike vertical BR, the machine offset is applied here.
                            For i = 0 To n - 1
                                Dim TmpCorrd As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Distance
                                Channel_2 = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Channel
                                TmpTkDatmCorrd = TmpCorrd * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Loss
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Channel = Channel_2

                                If Common.CommonAtt.MachineUsed = 0 Then
                                    SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Left + SinglePlateStruct.PlateCoor.DefectWidth * (Channel_2 - 1) + Ycorrd
                                Else
                                    SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Left + SinglePlateStruct.PlateCoor.DefectWidth * Channel_2 + Ycorrd
                                End If
                                TkDatm = Bottom - TmpTkDatmCorrd - SinglePlateStruct.PlateCoor.DefectLength + Xcorrd
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Y = TkDatm

                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectWidth
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectLength
                            Next
                        End If
                    End If
                ElseIf tankdatum = "TL" Then
                    ' Top-left datum on vertical plates, fixed scan: channels are counted back
                    ' from Right and distances measured down from Top.
                    If ScanMethod = "Fixed" Then

                        For i = 0 To n - 1
                            Dim TmpCorrd As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Distance
                            Channel_2 = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Channel
                            TmpTkDatmCorrd = TmpCorrd * SinglePlateStruct.PlateCoor.Scale
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Loss
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Channel = Channel_2
                            If Common.CommonAtt.MachineUsed = 0 Then
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Right - SinglePlateStruct.PlateCoor.DefectWidth * Channel_2 - Ycorrd
                            Else
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Right - SinglePlateStruct.PlateCoor.DefectWidth * (Channel_2 + 1) - Ycorrd
                            End If
                            ' Adding DefectLength moves the rectangle one full cell past the
                            ' scaled distance. For example, Top 20, a scaled distance of 50 and
                            ' DefectLength 8 give Y = 78, covering 78 to 86. DefectYCorrd is a
                            ' Double, so this value is not rounded as TkDatm would be.
                            DefectYCorrd = Top + TmpTkDatmCorrd - Xcorrd + SinglePlateStruct.PlateCoor.DefectLength
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Y = DefectYCorrd

                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectWidth
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectLength
                        Next
                    ElseIf ScanMethod = "Raster" Then
                        ' Odd raster tracks with the TL datum use the Left and Bottom layout,
                        ' ending each cell at the scaled distance above Bottom.
                        If Math.IEEERemainder(l, 2) Then
                            For i = 0 To n - 1
                                Dim TmpCorrd As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Distance
                                Channel_2 = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Channel
                                TmpTkDatmCorrd = TmpCorrd * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Loss
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Channel = Channel_2

                                If Common.CommonAtt.MachineUsed = 0 Then
                                    SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Left + SinglePlateStruct.PlateCoor.DefectWidth * (Channel_2 - 1) + Ycorrd
                                Else
                                    SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Left + SinglePlateStruct.PlateCoor.DefectWidth * Channel_2 + Ycorrd
                                End If
                                TkDatm = Bottom - TmpTkDatmCorrd - SinglePlateStruct.PlateCoor.DefectLength + Xcorrd
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Y = TkDatm

                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectWidth
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectLength
                            Next
                        Else
                            ' Even raster tracks with the TL datum count from Right and Top, like
                            ' TL Fixed, but without the extra DefectLength shift in Y.
                            For i = 0 To n - 1
                                Dim TmpCorrd As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Distance
                                Channel_2 = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Channel
                                TmpTkDatmCorrd = TmpCorrd * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Loss
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Channel = Channel_2

                                If Common.CommonAtt.MachineUsed = 0 Then
                                    SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Right - SinglePlateStruct.PlateCoor.DefectWidth * Channel_2 - Ycorrd
                                Else
                                    SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Right - SinglePlateStruct.PlateCoor.DefectWidth * (Channel_2 + 1) - Ycorrd
                                End If
                                TkDatm = Top + TmpTkDatmCorrd - Xcorrd
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Y = TkDatm

                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectWidth
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectLength
                            Next
                        End If
                    End If
                ElseIf tankdatum = "TR" Then
                    ' Top-right datum on vertical plates, fixed scan: the layout matches TL Fixed,
                    ' with channels counted back from Right and Y shifted one DefectLength past
                    ' the distance measured from Top.
                    If ScanMethod = "Fixed" Then

                        For i = 0 To n - 1
                            Dim TmpCorrd As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Distance
                            Channel_2 = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Channel
                            TmpTkDatmCorrd = TmpCorrd * SinglePlateStruct.PlateCoor.Scale
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Loss
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Channel = Channel_2

                            If Common.CommonAtt.MachineUsed = 0 Then
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Right - SinglePlateStruct.PlateCoor.DefectWidth * Channel_2 - Ycorrd
                            Else
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Right - SinglePlateStruct.PlateCoor.DefectWidth * (Channel_2 + 1) - Ycorrd
                            End If
                            ' The same one-cell shift as TL Fixed. Here the value passes through
                            ' the Integer TkDatm, so halves are rounded to even.
                            TkDatm = Top + TmpTkDatmCorrd - Xcorrd + SinglePlateStruct.PlateCoor.DefectLength
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Y = TkDatm

                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectWidth
                            SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectLength
                        Next
                    ElseIf ScanMethod = "Raster" Then
                        ' Odd raster tracks with the TR datum use the Left and Bottom layout, with
                        ' the one-cell machine offset on X.
                        If Math.IEEERemainder(l, 2) Then
                            For i = 0 To n - 1
                                Dim TmpCorrd As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Distance
                                Channel_2 = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Channel
                                TmpTkDatmCorrd = TmpCorrd * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Loss
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Channel = Channel_2

                                If Common.CommonAtt.MachineUsed = 0 Then
                                    SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Left + SinglePlateStruct.PlateCoor.DefectWidth * (Channel_2 - 1) + Ycorrd
                                Else
                                    SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Left + SinglePlateStruct.PlateCoor.DefectWidth * Channel_2 + Ycorrd
                                End If
                                TkDatm = Bottom - TmpTkDatmCorrd - SinglePlateStruct.PlateCoor.DefectLength + Xcorrd
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Y = TkDatm

                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectWidth
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectLength
                            Next
                        Else
                            ' Even raster tracks with the TR datum count from Right and measure
                            ' down from Top, with no DefectLength shift.
                            For i = 0 To n - 1
                                Dim TmpCorrd As Integer = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Distance
                                Channel_2 = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Channel
                                TmpTkDatmCorrd = TmpCorrd * SinglePlateStruct.PlateCoor.Scale
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Loss = TankData.Tank.Row(Row).Plates(Plate).Track(l).DefectArr(i).Loss
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Channel = Channel_2

                                If Common.CommonAtt.MachineUsed = 0 Then
                                    SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Right - SinglePlateStruct.PlateCoor.DefectWidth * Channel_2 - Ycorrd
                                Else
                                    SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.X = Right - SinglePlateStruct.PlateCoor.DefectWidth * (Channel_2 + 1) - Ycorrd
                                End If
                                TkDatm = Top + TmpTkDatmCorrd - Xcorrd
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Y = TkDatm

                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Width = SinglePlateStruct.PlateCoor.DefectWidth
                                SinglePlateStruct.PlateCoor.Track(l).Defects(i).Rect.Height = SinglePlateStruct.PlateCoor.DefectLength
                            Next
                        End If
                    End If
                End If
            End If


        Next

        ' Forces a full, blocking garbage collection every time the method finishes, so calling it
        ' once per plate adds that cost for each plate.
        GC.Collect()
    End Sub
End Class
