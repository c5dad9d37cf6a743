' Computes, in plate-image pixels, the rectangle of each transverse scan track of one plate and
' the sub-rectangles listed in each track's NotsArr, stores them in PlateCoor.Trans, and then
' passes each track to VertTransDefects. The plate reference corner decides whether tracks are
' measured from the plate's top or bottom edge. The track's ScanDirection decides whether the
' track is laid from PlateLeft or from PlateRight. A track laid from the left gets the flag pair
' True, True on its VertTransDefects call, and one laid from the right gets False, False.
' PlateCoor.Scale, TankData and the CommonAtt settings are read from shared state, and
' PlateCoor.Trans is rebuilt on every call.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Math
Imports Newtonsoft.Json
Imports System.Runtime.InteropServices

Partial Public Class DrawPlate
    Inherits FillGraphicData

    ''' <summary>
    ''' Row and Plate are 1-based, so each is reduced by one before indexing TankData. Y grows
    ''' downward: bottom-referenced tracks are placed by subtracting from PlateBottom, and
    ''' top-referenced ones by adding to PlateTop. PlateReference is compared case-insensitively. A
    ''' value other than BL, BR, TR or TL leaves the resized Trans entries at their defaults, and
    ''' VertTransDefects is not called.
    ''' </summary>
    Private Sub VerticalTransDefects(Row As Integer, Plate As Integer, PlateLeft As Integer, PlateRight As Integer, PlateTop As Integer, PlateBottom As Integer, ScaledTrackWidth As Integer, PlateReference As String)
        ' One PlateCoor.Trans entry is made for each entry of the plate's Transverse array. With
        ' zero tracks the ReDim below yields an empty array, and every loop is skipped.
        Dim NoOfTrans As Integer = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse.Length

        Dim nt As Integer = 0

        ' ReDim without Preserve drops any rectangles left from an earlier call, so each track
        ' starts from a fresh entry.
        ReDim PlateCoor.Trans(NoOfTrans - 1)


        ' Only used to turn the width offset into a vertical pixel shift.
        Dim PlateScaling As Double = (PlateCoor.Scale) * CommonAtt.DefectWidthinMM * CommonAtt.NumberOfChannelsToConsume

        Dim NewHeight As Double = 0

        ' NewHeight stays 0 unless the plate has a positive width offset and MachineUsed converts
        ' to a nonzero integer. Both operands of And are always evaluated.
        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).FloormapDataWidthOffset > 0 And CInt(CommonAtt.MachineUsed) <> 0 Then
            Dim offset As Double
            offset = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).FloormapDataWidthOffset / CommonAtt.DefectWidthinMM_3D)    'Offset needs to be in meters
            ' Example: an offset of 10 with DefectWidthinMM_3D 5 gives 2. With Scale 0.5,
            ' DefectWidthinMM 2 and 4 channels, PlateScaling is 4, so NewHeight is -8.
            ' Bottom-referenced cases add NewHeight and top-referenced cases subtract it, so in
            ' both the track moves 8 pixels away from its reference edge.
            NewHeight = NewHeight - (offset * PlateScaling)

        End If

        ' Every corner case repeats the same placement with the start side swapped. SAME lays the
        ' track from the corner's own side, and any other ScanDirection lays it from the opposite
        ' side.
        Select Case PlateReference.ToUpper
            Case "BL"

                For nt = 0 To NoOfTrans - 1
                    'Setting the top left corner of the transducer rectangle in the plate image.
                    If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).ScanDirection.ToUpper = "SAME" Then

                        ' Left-anchored track: it starts DistanceY in from PlateLeft and, with the
                        ' width below, ends Length from PlateLeft. Example: PlateLeft 100,
                        ' DistanceY 1, Length 6 and Scale 10 give X 110 and width 50, ending at
                        ' 160.
                        PlateCoor.Trans(nt).Rect.X = PlateLeft + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).DistanceY * PlateCoor.Scale

                        ' The track's lower edge sits DistanceX above PlateBottom, because
                        ' ScaledTrackWidth is subtracted to reach its top edge. A negative
                        ' NewHeight then lifts it further up.
                        PlateCoor.Trans(nt).Rect.Y = PlateBottom - ScaledTrackWidth - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).DistanceX * PlateCoor.Scale + NewHeight
                        PlateCoor.Trans(nt).Rect.Height = ScaledTrackWidth
                        ' Every branch uses a width of (Length - DistanceY) scaled. The track
                        ' therefore covers the span from DistanceY to Length, measured from
                        ' whichever side it is laid from.
                        PlateCoor.Trans(nt).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).Length * PlateCoor.Scale) - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).DistanceY * PlateCoor.Scale


                        Dim Max As Integer

                        ' When NotsArr is empty, Max is -1, the ReDim below yields an empty Nots
                        ' array, and the loop does not run. NotsArr itself must exist, because its
                        ' Length is read outside the Try.
                        Max = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr.Length - 1
                        Dim n As Integer

                        ReDim PlateCoor.Trans(nt).Nots(Max)
                        For n = 0 To Max
                            ' On the left-anchored side, each span starts Start units right of
                            ' PlateLeft, is Ends - Start units wide, and shares the track's Y and
                            ' height. An exception on one entry is swallowed, and the loop moves
                            ' on to the next entry.
                            Try
                                PlateCoor.Trans(nt).Nots(n).Rect.X = PlateLeft + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr(n).Start * PlateCoor.Scale
                                PlateCoor.Trans(nt).Nots(n).Rect.Y = PlateCoor.Trans(nt).Rect.Y
                                PlateCoor.Trans(nt).Nots(n).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr(n).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr(n).Start) * PlateCoor.Scale
                                PlateCoor.Trans(nt).Nots(n).Rect.Height = ScaledTrackWidth
                            Catch ex As Exception

                            End Try
                        Next


                        ' This call comes after Rect and Nots for track nt are set, so
                        ' VertTransDefects works on the finished geometry of that track.
                        VertTransDefects(True, True, Row, Plate, nt)


                    Else
                        ' Right-anchored track, the mirror of the left case. Example: PlateRight
                        ' 500, Length 6, DistanceY 1 and Scale 10 give X 440 and width 50, so the
                        ' track ends at 490, DistanceY in from the right edge.
                        PlateCoor.Trans(nt).Rect.X = PlateRight - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).Length * PlateCoor.Scale
                        PlateCoor.Trans(nt).Rect.Y = PlateBottom - ScaledTrackWidth - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).DistanceX * PlateCoor.Scale + NewHeight

                        PlateCoor.Trans(nt).Rect.Height = ScaledTrackWidth
                        PlateCoor.Trans(nt).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).Length * PlateCoor.Scale) - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).DistanceY * PlateCoor.Scale

                        Dim Max As Integer

                        Max = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr.Length - 1
                        Dim n As Integer

                        ReDim PlateCoor.Trans(nt).Nots(Max)

                        For n = 0 To Max
                            Try
                                ' Spans are mirrored as well, with X taken from Ends. A span from
                                ' Start 1 to Ends 3 with Scale 10 and PlateRight 500 covers 470 to
                                ' 490, matching a left-anchored span from 110 to 130 on a plate
                                ' starting at 100.
                                PlateCoor.Trans(nt).Nots(n).Rect.X = PlateRight - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr(n).Ends * PlateCoor.Scale
                                PlateCoor.Trans(nt).Nots(n).Rect.Y = PlateCoor.Trans(nt).Rect.Y
                                PlateCoor.Trans(nt).Nots(n).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr(n).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr(n).Start) * PlateCoor.Scale
                                PlateCoor.Trans(nt).Nots(n).Rect.Height = ScaledTrackWidth
                            Catch ex As Exception

                            End Try
                        Next
                        ' Right-anchored tracks pass False, False, so VertTransDefects can tell
                        ' which side the track's coordinates were measured from.
                        VertTransDefects(False, False, Row, Plate, nt)

                    End If

                Next
            ' Bottom-right: vertical placement is the same as BL, but SAME lays tracks from
            ' PlateRight and any other direction lays them from PlateLeft, the reverse of BL.
            Case "BR"
                For nt = 0 To NoOfTrans - 1
                    'Setting the top left corner of the transducer rectangle in the plate image.
                    If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).ScanDirection.ToUpper = "SAME" Then

                        PlateCoor.Trans(nt).Rect.X = PlateRight - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).Length * PlateCoor.Scale
                        PlateCoor.Trans(nt).Rect.Y = PlateBottom - ScaledTrackWidth - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).DistanceX * PlateCoor.Scale + NewHeight
                        PlateCoor.Trans(nt).Rect.Height = ScaledTrackWidth
                        PlateCoor.Trans(nt).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).Length * PlateCoor.Scale) - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).DistanceY * PlateCoor.Scale

                        Dim Max As Integer

                        Max = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr.Length - 1
                        Dim n As Integer
                        ReDim PlateCoor.Trans(nt).Nots(Max)

                        For n = 0 To Max
                            Try
                                PlateCoor.Trans(nt).Nots(n).Rect.X = PlateRight - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr(n).Ends * PlateCoor.Scale
                                PlateCoor.Trans(nt).Nots(n).Rect.Y = PlateCoor.Trans(nt).Rect.Y
                                PlateCoor.Trans(nt).Nots(n).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr(n).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr(n).Start) * PlateCoor.Scale
                                PlateCoor.Trans(nt).Nots(n).Rect.Height = ScaledTrackWidth
                            Catch ex As Exception

                            End Try
                        Next
                        VertTransDefects(False, False, Row, Plate, nt)

                    Else
                        ' A non-SAME track at BR uses the same left-anchored formulas as a SAME
                        ' track at BL, including span placement from Start.
                        PlateCoor.Trans(nt).Rect.X = PlateLeft + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).DistanceY * PlateCoor.Scale
                        PlateCoor.Trans(nt).Rect.Y = PlateBottom - ScaledTrackWidth - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).DistanceX * PlateCoor.Scale + NewHeight
                        PlateCoor.Trans(nt).Rect.Height = ScaledTrackWidth
                        PlateCoor.Trans(nt).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).Length * PlateCoor.Scale) - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).DistanceY * PlateCoor.Scale

                        Dim Max As Integer

                        Max = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr.Length - 1
                        Dim n As Integer

                        ReDim PlateCoor.Trans(nt).Nots(Max)
                        For n = 0 To Max
                            Try
                                PlateCoor.Trans(nt).Nots(n).Rect.X = PlateLeft + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr(n).Start * PlateCoor.Scale
                                PlateCoor.Trans(nt).Nots(n).Rect.Y = PlateCoor.Trans(nt).Rect.Y
                                PlateCoor.Trans(nt).Nots(n).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr(n).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr(n).Start) * PlateCoor.Scale
                                PlateCoor.Trans(nt).Nots(n).Rect.Height = ScaledTrackWidth
                            Catch ex As Exception

                            End Try
                        Next
                        VertTransDefects(True, True, Row, Plate, nt)

                    End If

                Next


            ' Top-right: vertical placement switches to PlateTop, while the left or right choice
            ' matches BR.
            Case "TR"

                For nt = 0 To NoOfTrans - 1
                    'Setting the top left corner of the transducer rectangle in the plate image.
                    If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).ScanDirection.ToUpper = "SAME" Then
                        PlateCoor.Trans(nt).Rect.X = PlateRight - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).Length * PlateCoor.Scale
                        ' The track's top edge sits DistanceX below PlateTop. Subtracting a
                        ' negative NewHeight moves it further down into the plate, mirroring the
                        ' upward shift used for bottom references.
                        PlateCoor.Trans(nt).Rect.Y = PlateTop + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).DistanceX * PlateCoor.Scale - NewHeight
                        PlateCoor.Trans(nt).Rect.Height = ScaledTrackWidth
                        PlateCoor.Trans(nt).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).Length * PlateCoor.Scale) - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).DistanceY * PlateCoor.Scale

                        Dim Max As Integer

                        Max = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr.Length - 1
                        Dim n As Integer

                        ReDim PlateCoor.Trans(nt).Nots(Max)

                        For n = 0 To Max
                            Try
                                PlateCoor.Trans(nt).Nots(n).Rect.X = PlateRight - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr(n).Ends * PlateCoor.Scale
                                PlateCoor.Trans(nt).Nots(n).Rect.Y = PlateCoor.Trans(nt).Rect.Y
                                PlateCoor.Trans(nt).Nots(n).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr(n).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr(n).Start) * PlateCoor.Scale
                                PlateCoor.Trans(nt).Nots(n).Rect.Height = ScaledTrackWidth
                            Catch ex As Exception

                            End Try
                        Next
                        VertTransDefects(False, False, Row, Plate, nt)

                    Else
                        ' A non-SAME track at TR is left-anchored, with the same X, width and span
                        ' formulas as BL SAME.
                        PlateCoor.Trans(nt).Rect.X = PlateLeft + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).DistanceY * PlateCoor.Scale
                        PlateCoor.Trans(nt).Rect.Y = PlateTop + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).DistanceX * PlateCoor.Scale - NewHeight
                        PlateCoor.Trans(nt).Rect.Height = ScaledTrackWidth
                        PlateCoor.Trans(nt).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).Length * PlateCoor.Scale) - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).DistanceY * PlateCoor.Scale

                        Dim Max As Integer

                        Max = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr.Length - 1
                        Dim n As Integer

                        ReDim PlateCoor.Trans(nt).Nots(Max)

                        For n = 0 To Max
                            Try
                                PlateCoor.Trans(nt).Nots(n).Rect.X = PlateLeft + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr(n).Start * PlateCoor.Scale
                                PlateCoor.Trans(nt).Nots(n).Rect.Y = PlateCoor.Trans(nt).Rect.Y
                                PlateCoor.Trans(nt).Nots(n).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr(n).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr(n).Start) * PlateCoor.Scale
                                PlateCoor.Trans(nt).Nots(n).Rect.Height = ScaledTrackWidth
                            Catch ex As Exception

                            End Try
                        Next
                        VertTransDefects(True, True, Row, Plate, nt)
                    End If
                Next
            ' Top-left uses the top-edge placement of TR and the left or right choice of BL.
            Case "TL" ' Top Left Corner of Plate

                For nt = 0 To NoOfTrans - 1
                    'Setting the top left corner of the transducer rectangle in the plate image.
                    If TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).ScanDirection.ToUpper = "SAME" Then
                        PlateCoor.Trans(nt).Rect.X = PlateLeft + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).DistanceY * PlateCoor.Scale
                        PlateCoor.Trans(nt).Rect.Y = PlateTop + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).DistanceX * PlateCoor.Scale - NewHeight
                        PlateCoor.Trans(nt).Rect.Height = ScaledTrackWidth
                        PlateCoor.Trans(nt).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).Length * PlateCoor.Scale) - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).DistanceY * PlateCoor.Scale
                        VertTransDefects(True, True, Row, Plate, nt)

                        Dim Max As Integer

                        Max = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr.Length - 1
                        Dim n As Integer

                        ReDim PlateCoor.Trans(nt).Nots(Max)
                        For n = 0 To Max
                            Try
                                PlateCoor.Trans(nt).Nots(n).Rect.X = PlateLeft + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr(n).Start * PlateCoor.Scale
                                PlateCoor.Trans(nt).Nots(n).Rect.Y = PlateCoor.Trans(nt).Rect.Y
                                PlateCoor.Trans(nt).Nots(n).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr(n).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr(n).Start) * PlateCoor.Scale
                                PlateCoor.Trans(nt).Nots(n).Rect.Height = ScaledTrackWidth
                            Catch ex As Exception

                            End Try
                        Next
                    Else
                        ' A non-SAME track at TL is right-anchored, with X set so that the track's
                        ' far end lands DistanceY in from PlateRight.
                        PlateCoor.Trans(nt).Rect.X = PlateRight - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).Length * PlateCoor.Scale
                        PlateCoor.Trans(nt).Rect.Y = PlateTop + TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).DistanceX * PlateCoor.Scale - NewHeight
                        PlateCoor.Trans(nt).Rect.Height = ScaledTrackWidth
                        ' This width equals (Length - DistanceY) times Scale, the same as every
                        ' other branch, written with Scale factored out.
                        PlateCoor.Trans(nt).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).Length - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).DistanceY) * PlateCoor.Scale

                        Dim Max As Integer

                        Max = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr.Length - 1
                        Dim n As Integer

                        ReDim PlateCoor.Trans(nt).Nots(Max)
                        For n = 0 To Max
                            Try
                                ' Right-anchored spans again take X from Ends, so their order
                                ' along the track is reversed relative to the left-anchored
                                ' layout.
                                PlateCoor.Trans(nt).Nots(n).Rect.X = PlateRight - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr(n).Ends * PlateCoor.Scale
                                PlateCoor.Trans(nt).Nots(n).Rect.Y = PlateCoor.Trans(nt).Rect.Y
                                PlateCoor.Trans(nt).Nots(n).Rect.Width = (TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr(n).Ends - TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(nt).NotsArr(n).Start) * PlateCoor.Scale
                                PlateCoor.Trans(nt).Nots(n).Rect.Height = ScaledTrackWidth
                            Catch ex As Exception

                            End Try
                        Next
                        ' After the loop, Trans holds one rectangle for each transverse track of
                        ' this plate, each with its own Nots array.
                        VertTransDefects(False, False, Row, Plate, nt)

                    End If
                Next
        End Select


    End Sub
End Class
