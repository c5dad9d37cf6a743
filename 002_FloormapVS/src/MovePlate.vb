' Keeps two shared plate records, PlateCoor and PriPlate, in step with their scroll values by
' shifting stored rectangles by the change since the previous call. Each record holds current and
' previous horizontal and vertical scroll values, the plate bounds in PlateDimens, and Track and
' Trans arrays whose items carry their own Nots and Defects rectangles. Every method computes the
' delta, stores the current value as the new previous one, and then moves the plate, each item and
' its nested rectangles. The caller must set HorScroll or VertScroll before calling. The returned
' string is the applied delta.
Option Strict On
Option Explicit On
Public Class MovePlate
    ''' <summary>
    ''' Shifts PlateCoor horizontally by HorScroll minus PreviousHScrollBarValue. With a previous
    ''' value of 40 and HorScroll 55, the move is 15: every X grows by 15, the previous value
    ''' becomes 55, and "15" is returned. A second call without a new HorScroll returns "0" and
    ''' moves nothing.
    ''' </summary>
    Public Function HorPlateScroll() As String
        Dim _Sing As New SinglePlateStruct
        Dim PlateMove, i, j, k, m As Integer, Result As String

        PlateMove = SinglePlateStruct.PlateCoor.HorScroll - SinglePlateStruct.PlateCoor.PreviousHScrollBarValue
        ' Saving the current value here makes each call apply only the change, so positions build
        ' up offsets instead of being set outright. Without this line every call would repeat the
        ' same shift.
        SinglePlateStruct.PlateCoor.PreviousHScrollBarValue = SinglePlateStruct.PlateCoor.HorScroll


        Result = CStr(PlateMove)

        ' The plate bounds move before any item is touched, and this step sits outside the Try
        ' blocks.
        SinglePlateStruct.PlateCoor.PlateDimens.X += PlateMove

        Try

            ' Track may be Nothing, and then the code goes straight to Trans.
            If SinglePlateStruct.PlateCoor.Track IsNot Nothing Then
            For i = 0 To SinglePlateStruct.PlateCoor.Track.Length - 1

                SinglePlateStruct.PlateCoor.Track(i).Rect.X += PlateMove

                ' Each nested loop has its own Try. A Nothing Nots or Defects array on one item is
                ' ignored, and the other array and the remaining items still shift.
                Try

                    For j = 0 To SinglePlateStruct.PlateCoor.Track(i).Nots.Length - 1

                        SinglePlateStruct.PlateCoor.Track(i).Nots(j).Rect.X += PlateMove

                    Next
                Catch ex As Exception
                End Try


                Try

                    For m = 0 To SinglePlateStruct.PlateCoor.Track(i).Defects.Length - 1

                        SinglePlateStruct.PlateCoor.Track(i).Defects(m).Rect.X += PlateMove

                    Next
                Catch ex As Exception
                End Try

            Next
            End If


            ' Trans has no Nothing check. If it is Nothing, the exception ends here, so the Trans
            ' shift is skipped while the Track items keep their new positions.
            Try

                For k = 0 To SinglePlateStruct.PlateCoor.Trans.Length - 1

                    SinglePlateStruct.PlateCoor.Trans(k).Rect.X += PlateMove

                    Try

                        For j = 0 To SinglePlateStruct.PlateCoor.Trans(k).Nots.Length - 1

                            SinglePlateStruct.PlateCoor.Trans(k).Nots(j).Rect.X += PlateMove

                        Next
                    Catch ex As Exception
                    End Try

                    Try

                        For m = 0 To SinglePlateStruct.PlateCoor.Trans(k).Defects.Length - 1

                            SinglePlateStruct.PlateCoor.Trans(k).Defects(m).Rect.X += PlateMove

                        Next
                    Catch
                    End Try

                Next

            Catch

            End Try

        Catch ex As Exception

        End Try

        Return Result
    End Function
    ''' <summary>
    ''' Horizontal shift for PriPlate. It keeps its own PreviousHScrollBarValue, so its delta does
    ''' not depend on PlateCoor's scrolling.
    ''' </summary>
    Public Function HorPRIPlateScroll() As String
        Dim _Sing As New SinglePlateStruct
        Dim PlateMove, i, j, k, m As Integer, Result As String

        PlateMove = SinglePlateStruct.PriPlate.HorScroll - SinglePlateStruct.PriPlate.PreviousHScrollBarValue
        SinglePlateStruct.PriPlate.PreviousHScrollBarValue = SinglePlateStruct.PriPlate.HorScroll


        Result = CStr(PlateMove)

        SinglePlateStruct.PriPlate.PlateDimens.X += PlateMove

        ' This Track loop has no Nothing check and no enclosing Try, so PriPlate.Track must be set
        ' before calling. Otherwise the exception reaches the caller after PlateDimens and
        ' PreviousHScrollBarValue have already changed.
        For i = 0 To SinglePlateStruct.PriPlate.Track.Length - 1

            SinglePlateStruct.PriPlate.Track(i).Rect.X += PlateMove

            Try

                For j = 0 To SinglePlateStruct.PriPlate.Track(i).Nots.Length - 1

                    SinglePlateStruct.PriPlate.Track(i).Nots(j).Rect.X += PlateMove
                Next

            Catch ex As Exception
            End Try

            Try

                For m = 0 To SinglePlateStruct.PriPlate.Track(i).Defects.Length - 1
                    SinglePlateStruct.PriPlate.Track(i).Defects(m).Rect.X += PlateMove
                Next

            Catch ex As Exception
            End Try

        Next
        Try

            For k = 0 To SinglePlateStruct.PriPlate.Trans.Length - 1

                SinglePlateStruct.PriPlate.Trans(k).Rect.X += PlateMove

                Try

                    For j = 0 To SinglePlateStruct.PriPlate.Trans(k).Nots.Length - 1

                        SinglePlateStruct.PriPlate.Trans(k).Nots(j).Rect.X += PlateMove
                    Next

                Catch ex As Exception
                End Try

                Try

                    For m = 0 To SinglePlateStruct.PriPlate.Trans(k).Defects.Length - 1
                        SinglePlateStruct.PriPlate.Trans(k).Defects(m).Rect.X += PlateMove
                    Next

                Catch
                End Try

            Next

        Catch

        End Try

        Return Result
    End Function
    ''' <summary>
    ''' Vertical counterpart using VertScroll and PreviousVScrollBarValue and adding the delta to
    ''' each Y. Scrolling from 120 back to 100 gives -20, so every Y drops by 20 and "-20" is
    ''' returned.
    ''' </summary>
    Public Function VertPlateScroll() As String
        Dim _Sing As New SinglePlateStruct
        Dim PlateMove, i, j, k, m As Integer, Result As String

        PlateMove = SinglePlateStruct.PlateCoor.VertScroll - SinglePlateStruct.PlateCoor.PreviousVScrollBarValue
        SinglePlateStruct.PlateCoor.PreviousVScrollBarValue = SinglePlateStruct.PlateCoor.VertScroll


        Result = CStr(PlateMove)

        SinglePlateStruct.PlateCoor.PlateDimens.Y += PlateMove

        Try


            If SinglePlateStruct.PlateCoor.Track IsNot Nothing Then
                For i = 0 To SinglePlateStruct.PlateCoor.Track.Length - 1
                    SinglePlateStruct.PlateCoor.Track(i).Rect.Y += PlateMove
                    ' Here Nots and Defects are both checked for Nothing and wrapped in a Try. A
                    ' missing array is skipped without raising an exception.
                    If SinglePlateStruct.PlateCoor.Track(i).Nots IsNot Nothing Then
                        Try
                            For j = 0 To SinglePlateStruct.PlateCoor.Track(i).Nots.Length - 1
                                SinglePlateStruct.PlateCoor.Track(i).Nots(j).Rect.Y += PlateMove
                            Next
                        Catch e As Exception

                        End Try
                    End If
                    If SinglePlateStruct.PlateCoor.Track(i).Defects IsNot Nothing Then
                        Try
                            For m = 0 To SinglePlateStruct.PlateCoor.Track(i).Defects.Length - 1
                                SinglePlateStruct.PlateCoor.Track(i).Defects(m).Rect.Y += PlateMove
                            Next
                        Catch e As Exception

                        End Try
                    End If

                Next
            End If

                Try
                    If SinglePlateStruct.PlateCoor.Trans IsNot Nothing Then


                        Dim TransLen = SinglePlateStruct.PlateCoor.Trans.Length

                        For k = 0 To SinglePlateStruct.PlateCoor.Trans.Length - 1

                            SinglePlateStruct.PlateCoor.Trans(k).Rect.Y += PlateMove
                            Try
                                For j = 0 To SinglePlateStruct.PlateCoor.Trans(k).Nots.Length - 1
                                    SinglePlateStruct.PlateCoor.Trans(k).Nots(j).Rect.Y += PlateMove
                                Next
                            Catch e As Exception

                            End Try

                            ' This Defects loop has a Nothing check but no Try of its own. An
                            ' exception inside it is caught by the Try around the Trans loop, and
                            ' that ends the shift for the remaining Trans items.
                            If SinglePlateStruct.PlateCoor.Trans(k).Defects IsNot Nothing Then
                            For m = 0 To SinglePlateStruct.PlateCoor.Trans(k).Defects.Length - 1
                                SinglePlateStruct.PlateCoor.Trans(k).Defects(m).Rect.Y += PlateMove
                            Next
                            End If

                        Next
                    End If
                Catch ex As Exception

                End Try
        Catch

        End Try

        Return Result
    End Function
    ''' <summary>
    ''' Vertical shift for PriPlate with its own PreviousVScrollBarValue. As in HorPRIPlateScroll,
    ''' Track is looped without a Nothing check, so it must already be set.
    ''' </summary>
    Public Function VertPRIPlateScroll() As String
        Dim _Sing As New SinglePlateStruct
        Dim PlateMove, i, j, k, m As Integer, Result As String

        PlateMove = SinglePlateStruct.PriPlate.VertScroll - SinglePlateStruct.PriPlate.PreviousVScrollBarValue
        SinglePlateStruct.PriPlate.PreviousVScrollBarValue = SinglePlateStruct.PriPlate.VertScroll


        Result = CStr(PlateMove)

        SinglePlateStruct.PriPlate.PlateDimens.Y += PlateMove
        For i = 0 To SinglePlateStruct.PriPlate.Track.Length - 1

            SinglePlateStruct.PriPlate.Track(i).Rect.Y += PlateMove
            Try
                For j = 0 To SinglePlateStruct.PriPlate.Track(i).Nots.Length - 1

                    SinglePlateStruct.PriPlate.Track(i).Nots(j).Rect.Y += PlateMove

                Next
            Catch ex As Exception

            End Try
            Try
                For m = 0 To SinglePlateStruct.PriPlate.Track(i).Defects.Length - 1
                    SinglePlateStruct.PriPlate.Track(i).Defects(m).Rect.Y += PlateMove
                Next
            Catch ex As Exception

            End Try
        Next
        ' A Nothing Trans lands in this Try and skips only the Trans shift. The Track items and
        ' the plate bounds have already moved by then.
        Try


            Dim TransLen = SinglePlateStruct.PriPlate.Trans.Length

            For k = 0 To SinglePlateStruct.PriPlate.Trans.Length - 1

                SinglePlateStruct.PriPlate.Trans(k).Rect.Y += PlateMove
                Try
                    For j = 0 To SinglePlateStruct.PriPlate.Trans(k).Nots.Length - 1
                        SinglePlateStruct.PriPlate.Trans(k).Nots(j).Rect.Y += PlateMove
                    Next
                Catch ex As Exception

                End Try
                If SinglePlateStruct.PriPlate.Trans(k).Defects IsNot Nothing Then
                For m = 0 To SinglePlateStruct.PriPlate.Trans(k).Defects.Length - 1
                    SinglePlateStruct.PriPlate.Trans(k).Defects(m).Rect.Y += PlateMove
                Next
                End If

            Next
        Catch

        End Try


        Return Result
    End Function

End Class
