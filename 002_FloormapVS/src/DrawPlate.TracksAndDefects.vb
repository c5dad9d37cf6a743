' Paints one plate's tracks, transverse strips, their Nots (not-scanned areas) and defect markers
' onto a GDI+ Graphics. Geometry comes from SinglePlateStruct.PlateCoor, and comments and surface
' data come from TankData, whose 0-based indices are the 1-based PlateCoor Row and Plate minus
' one. DrawTracksANDDefects draws one track per call and can then call DefectDrawing, which
' gathers, filters and paints the defects of every track and transverse channel of the plate.
' DrawTransverse draws one transverse strip and its Nots. The look is steered by shared
' Common.CommonAtt flags, and most failures are caught where they occur, so incomplete data gives
' a partial picture instead of an error.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Drawing.Text
Partial Public Class DrawPlate
    Inherits FillGraphicData


    ''' <summary>
    ''' Draws track TrackLoop of the current plate (fill, outline, then its Nots), then optionally
    ''' all of the plate's defects. In PrintingMode the overlay setting is swapped for its print
    ''' counterpart for the length of the call and put back at the end.
    ''' </summary>
    Private Sub DrawTracksANDDefects(g As Graphics, TrackLoop As Integer, ShowNonScanned As Boolean,
                                     PrintingMode As Boolean, DrawDefects As Boolean)
        Dim PLSCoor As New SinglePlateStruct
        Dim DC As New ColourClass
        Dim DC_byte As New ColourClass
        Dim I As Integer
        ' Holds the caller's OverlayAllDefectsOnTracksPlateView while printing swaps it, so the
        ' value can be restored when the method ends.
        Dim OverlayAllDefectsOnTracksPlateView As Boolean
        ' The swap sits outside any Try. Restoring it at the end depends on the drawing steps
        ' between catching their own exceptions, which they do.
        If PrintingMode = True Then
            OverlayAllDefectsOnTracksPlateView = Common.CommonAtt.OverlayAllDefectsOnTracksPlateView
            Common.CommonAtt.OverlayAllDefectsOnTracksPlateView = Common.CommonAtt.OverlayAllDefectsOnTracksPrint
        End If
        ' With HidePlateTracks set, the track body and its Nots are skipped, but defects below are
        ' still drawn when DrawDefects is True.
        If Common.CommonAtt.HidePlateTracks = False Then
            Try
                ' When all defects are overlaid on tracks, neither the track rectangle nor its
                ' Nots are painted, so the defects show on the bare background.
                If Common.CommonAtt.OverlayAllDefectsOnTracksPlateView = False Then
                    ' Trackfill picks between the TB and TBT brushes for the body. Either way a
                    ' black outline follows.
                    If Common.CommonAtt.Trackfill Then
                        g.FillRectangle(TB, SinglePlateStruct.PlateCoor.Track(TrackLoop).Rect)
                    Else
                        g.FillRectangle(TBT, SinglePlateStruct.PlateCoor.Track(TrackLoop).Rect)
                    End If
                    g.DrawRectangle(Pens.Black, SinglePlateStruct.PlateCoor.Track(TrackLoop).Rect.X,
                                        SinglePlateStruct.PlateCoor.Track(TrackLoop).Rect.Y,
                                        SinglePlateStruct.PlateCoor.Track(TrackLoop).Rect.Width,
                                        SinglePlateStruct.PlateCoor.Track(TrackLoop).Rect.Height)
                    'Colour Nots
                    Try
                        ' A track without a Nots array draws no not-scanned areas at all.
                        If SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots Is Nothing = False Then
                            ' The loop starts at 1, so Nots(0) is never drawn, and a Nots array of
                            ' length 1 draws nothing.
                            For I = 1 To SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots.Length - 1
                                If ShowNonScanned Then
                                    Try
                                        ' Nots(I) and NotsArr(I) are matched by the same index.
                                        ' Row and Plate are 1-based in PlateCoor, so Row 3, Plate
                                        ' 2 reads NotComments.Row(2).Plates(1). An empty comment
                                        ' gives the plain NotBorderBrush fill with a black
                                        ' outline. Any comment switches to NotCOMMENTBorderBrush
                                        ' with NotBorderPen.
                                        If TankData.NotComments.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).
                                            Track(TrackLoop).NotsArr(I).Comment = "" Then
                                            g.FillRectangle(NotBorderBrush, SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect)
                                            g.DrawRectangle(Pens.Black, SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect.X,
                                                                SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect.Y,
                                                                SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect.Width,
                                                                SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect.Height)
                                        Else
                                            g.FillRectangle(NotCOMMENTBorderBrush, SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect)
                                            g.DrawRectangle(NotBorderPen, SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect.X,
                                                                SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect.Y,
                                                                SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect.Width,
                                                                SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect.Height)
                                        End If
                                        ' Skips the drawing block after the If, so a not is
                                        ' painted once per pass.
                                        Continue For
                                    Catch ex As Exception

                                        ' If the comment lookup throws (for example, no comment
                                        ' data for this row, plate or index), the not still gets
                                        ' the plain fill and black outline. A failure here is
                                        ' ignored, and the loop moves on.
                                        Try
                                            g.FillRectangle(NotBorderBrush, SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect)
                                            g.DrawRectangle(Pens.Black, SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect.X,
                                                                SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect.Y,
                                                                SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect.Width,
                                                                SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect.Height)
                                        Catch ex2 As Exception
                                        End Try

                                        Continue For

                                    End Try

                                End If
                                ' Reached only when ShowNonScanned is False. It applies the same
                                ' comment-based choice of brush and pen.
                                Try
                                    If TankData.NotComments.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).
                                            Track(TrackLoop).NotsArr(I).Comment = "" Then
                                        g.FillRectangle(NotBorderBrush, SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect)
                                        g.DrawRectangle(Pens.Black, SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect.X,
                                                                SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect.Y,
                                                                SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect.Width,
                                                                SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect.Height)
                                    Else
                                        g.FillRectangle(NotCOMMENTBorderBrush, SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect)
                                        g.DrawRectangle(NotBorderPen, SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect.X,
                                                                SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect.Y,
                                                                SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect.Width,
                                                                SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect.Height)
                                    End If
                                Catch ex As Exception
                                    ' The lookup failed, so the no-comment style is used. Any
                                    ' drawing error is ignored so that later Nots are still tried.
                                    Try
                                        g.FillRectangle(NotBorderBrush, SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect)
                                        g.DrawRectangle(Pens.Black, SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect.X,
                                                                SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect.Y,
                                                                SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect.Width,
                                                                SinglePlateStruct.PlateCoor.Track(TrackLoop).Nots(I).Rect.Height)
                                    Catch ex2 As Exception
                                    End Try

                                End Try
                            Next
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception

            End Try
        End If

        ' The whole plate's defects are drawn here, not only those of track TrackLoop. Row and
        ' Plate are turned into the 0-based indices DefectDrawing expects.
        If DrawDefects Then
            DefectDrawing(SinglePlateStruct.PlateCoor, g, SinglePlateStruct.PlateCoor.Row - 1, SinglePlateStruct.PlateCoor.Plate - 1,
                          ColourClass.DefectDrawingColour.Colour, Common.CommonAtt.ShowBloatedDefects)
        End If

        ' Puts back the on-screen overlay setting saved at the start of printing.
        If PrintingMode = True Then
            Common.CommonAtt.OverlayAllDefectsOnTracksPlateView = OverlayAllDefectsOnTracksPlateView
        End If
    End Sub
    ''' <summary>
    ''' Collects every defect with Loss above zero from the plate's tracks and, unless
    ''' HideTransverse is set, its transverse channels. It then sorts them and paints each one that
    ''' passes the current surface and loss-threshold filters in a colour from
    ''' GetSurfaceIdentityColour. Nothing is drawn unless DefectCheck is set, and any exception ends
    ''' the drawing silently.
    ''' </summary>
    Public Sub DefectDrawing(ByRef PlateCoor As SinglePlateStruct.SinglePlate, ByRef gr As Drawing.Graphics, RowIndex As Integer, PlateIndex As Integer,
                             ColourOutput As ColourClass.DefectDrawingColour, ShowBloatedDefects As Boolean)
        Dim RowLoop As Integer
        Dim CurrentRow As Integer
        Dim CurrentPlate As Integer
        Dim DC As New ColourClass
        Try
            If Common.CommonAtt.DefectCheck Then
                Dim GD As New GraphicsData
                DC = New ColourClass
                ' RowIndex and PlateIndex are already 0-based and index TankData.Tank directly.
                CurrentRow = RowIndex
                CurrentPlate = PlateIndex
                ' The Using block disposes the brush on exit. Its colour is reset for each defect,
                ' so the initial red is never the painted colour.
                Using SB As New System.Drawing.SolidBrush(Color.Red)
                Dim ChannelCounter As Integer
                Dim LossCounter As Integer
                Dim LossRed As Integer
                Dim NoOfDefects As Integer
                Dim Rect As RectangleF
                Dim ArrayPoz As Integer
                Dim DefectArray() As DrawStruct.Defects
                Try
                    ' The first pass only counts qualifying defects to size DefectArray. The
                    ' second pass copies them in the same order and with the same filters.
                    For ChannelCounter = 0 To PlateCoor.Track.Length - 1
                        If PlateCoor.Track(ChannelCounter).Defects IsNot Nothing Then
                            For LossCounter = 0 To PlateCoor.Track(ChannelCounter).Defects.Length - 1
                                If PlateCoor.Track(ChannelCounter).Defects(LossCounter).Loss > 0 Then
                                    NoOfDefects = NoOfDefects + 1
                                End If
                            Next
                        End If
                    Next
                Catch ex As Exception
                End Try
                Try
                    ' The transverse count must follow the same HideTransverse test as the fill
                    ' pass below, or the array size and the number of items written would differ.
                    If Common.CommonAtt.HideTransverse = False Then
                        For ChannelCounter = 0 To PlateCoor.Trans.Length - 1
                            If PlateCoor.Trans(ChannelCounter).Defects IsNot Nothing Then
                                For LossCounter = 0 To PlateCoor.Trans(ChannelCounter).Defects.Length - 1
                                    If PlateCoor.Trans(ChannelCounter).Defects(LossCounter).Loss > 0 Then
                                        NoOfDefects = NoOfDefects + 1
                                    End If
                                Next
                            End If
                        Next
                    End If
                Catch ex As Exception
                End Try


                ' ReDim takes an upper bound, so N defects give N+1 slots. For 3 defects, indices
                ' 0 to 2 are filled and index 3 stays default with Loss 0, which the LossRed <> 0
                ' test below never draws.
                ReDim DefectArray(NoOfDefects)
                ArrayPoz = 0
                ' A Try wraps each whole pass, so an exception mid-pass stops that pass. Slots not
                ' reached keep Loss 0 and are not drawn.
                Try
                    For ChannelCounter = 0 To PlateCoor.Track.Length - 1
                        If PlateCoor.Track(ChannelCounter).Defects IsNot Nothing Then
                            If PlateCoor.Track(ChannelCounter).Defects IsNot Nothing Then
                                For LossCounter = 0 To PlateCoor.Track(ChannelCounter).Defects.Length - 1
                                    If PlateCoor.Track(ChannelCounter).Defects(LossCounter).Loss > 0 Then
                                        DefectArray(ArrayPoz).Loss = PlateCoor.Track(ChannelCounter).Defects(LossCounter).Loss
                                        DefectArray(ArrayPoz).Channel = PlateCoor.Track(ChannelCounter).Defects(LossCounter).Channel
                                        DefectArray(ArrayPoz).DefectID = PlateCoor.Track(ChannelCounter).Defects(LossCounter).DefectID
                                        DefectArray(ArrayPoz).Rect = PlateCoor.Track(ChannelCounter).Defects(LossCounter).Rect
                                        ' The surface share is read from TankData by the same
                                        ' channel and defect index as the PlateCoor defect, so the
                                        ' two arrays must stay in step.
                                        DefectArray(ArrayPoz).PercentageTopSurface = TankData.Tank.Row(CurrentRow).Plates(CurrentPlate).Track(ChannelCounter).DefectArr _
                                        (LossCounter).TopOrBottom
                                        ArrayPoz = ArrayPoz + 1

                                    End If
                                Next
                            End If
                        End If
                    Next
                Catch ex As Exception
                End Try

                Try
                    If Common.CommonAtt.HideTransverse = False Then
                        For ChannelCounter = 0 To PlateCoor.Trans.Length - 1
                            If PlateCoor.Trans(ChannelCounter).Defects IsNot Nothing Then
                                For LossCounter = 0 To PlateCoor.Trans(ChannelCounter).Defects.Length - 1
                                    If PlateCoor.Trans(ChannelCounter).Defects(LossCounter).Loss > 0 Then
                                        DefectArray(ArrayPoz).Loss = PlateCoor.Trans(ChannelCounter).Defects(LossCounter).Loss
                                        DefectArray(ArrayPoz).Channel = PlateCoor.Trans(ChannelCounter).Defects(LossCounter).Channel
                                        DefectArray(ArrayPoz).DefectID = PlateCoor.Trans(ChannelCounter).Defects(LossCounter).DefectID
                                        DefectArray(ArrayPoz).Rect = PlateCoor.Trans(ChannelCounter).Defects(LossCounter).Rect
                                        ' Transverse defects take their surface share from the
                                        ' Transverse list of TankData, indexed the same way as
                                        ' PlateCoor.Trans.
                                        DefectArray(ArrayPoz).PercentageTopSurface = TankData.Tank.Row(CurrentRow).Plates(CurrentPlate).Transverse(ChannelCounter).DefectArr _
                                        (LossCounter).TopOrBottom
                                        ArrayPoz = ArrayPoz + 1

                                    End If
                                Next
                            End If
                        Next
                    End If
                Catch ex As Exception
                End Try
                ' Sorting uses the comparison that DrawStruct.Defects defines. Later elements are
                ' painted over earlier ones where they overlap, so this order decides which colour
                ' shows.
                Array.Sort(DefectArray)
                LossRed = 0
                For LossCounter = 0 To DefectArray.Length - 1
                    ' With Bottom selected, only defects wholly on the top (100) are skipped. With
                    ' Top selected, only those wholly on the bottom (0) are skipped. Mixed values
                    ' such as 40 are drawn in every mode.
                    Select Case Common.CommonAtt.CurrentSurface_3D
                        Case Common.SurfaceType.Both
                        Case Common.SurfaceType.Bottom
                            If DefectArray(LossCounter).PercentageTopSurface = 100 Then Continue For
                        Case Common.SurfaceType.Top
                            If DefectArray(LossCounter).PercentageTopSurface = 0 Then Continue For
                    End Select
                    LossRed = DefectArray(LossCounter).Loss
                    ' A MaxLossThreshold of 100 removes the upper limit. With Min 10, a loss of
                    ' 120 is drawn when Max is 100 but skipped when Max is 90, and a loss of 5 is
                    ' always skipped.
                    If LossRed <> 0 AndAlso LossRed >= Common.CommonAtt.MinLossThreshold AndAlso
                        (LossRed <= Common.CommonAtt.MaxLossThreshold Or Common.CommonAtt.MaxLossThreshold = 100) Then
                        ' The colour depends on the loss, the top-surface percentage and the
                        ' requested output colouring.
                        SB.Color = DC.GetSurfaceIdentityColour(LossRed,
                                                                DefectArray(LossCounter).PercentageTopSurface, ColourOutput)
                        Rect = DefectArray(LossCounter).Rect
                        ' Bloated mode swaps the defect's own size for a fixed circle. Its centre
                        ' is the defect rectangle's original top-left corner, not its middle. A
                        ' rect at (40,60) with BloatedDefectSize 10 gives the ellipse box
                        ' (35,55,10,10).
                        If ShowBloatedDefects Then
                            Rect.Width = Common.CommonAtt.BloatedDefectSize
                            Rect.Height = Common.CommonAtt.BloatedDefectSize
                            Rect.X = Rect.X - (Rect.Width / 2)
                            Rect.Y = Rect.Y - (Rect.Height / 2)
                            gr.FillEllipse(SB, Rect)
                        Else
                            ' The normal mode fills the defect's stored rectangle unchanged.
                            gr.FillRectangle(SB, Rect)
                        End If

                    End If
                Next
                End Using
            End If
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Draws transverse strip TransLoop of the current plate: its body and outline, then each
    ''' not-scanned area. The Nots are styled by whether TankData holds a comment for them, and
    ''' ShownonScanned picks the outline pen of commented ones.
    ''' </summary>
    Private Sub DrawTransverse(g As Drawing.Graphics, TransLoop As Integer, ShownonScanned As Boolean)
        Dim DC As New ColourClass
        Dim NoDefectRect As SolidBrush
        NoDefectRect = New SolidBrush(Color.White)
        If Common.CommonAtt.HidePlateTracks = False Then
            ' Same body fill as the tracks: TB when Trackfill is set, TBT otherwise, then a black
            ' outline.
            If Common.CommonAtt.Trackfill Then
                g.FillRectangle(TB, SinglePlateStruct.PlateCoor.Trans(TransLoop).Rect)
            Else
                g.FillRectangle(TBT, SinglePlateStruct.PlateCoor.Trans(TransLoop).Rect)
            End If


            g.DrawRectangle(Pens.Black, SinglePlateStruct.PlateCoor.Trans(TransLoop).Rect.X,
                            SinglePlateStruct.PlateCoor.Trans(TransLoop).Rect.Y,
                            SinglePlateStruct.PlateCoor.Trans(TransLoop).Rect.Width,
                            SinglePlateStruct.PlateCoor.Trans(TransLoop).Rect.Height)
            ' If the comment list for this plate or strip cannot be read, the loop bound itself
            ' throws and no Nots of this strip are drawn.
            Try
                Dim I As Integer
                ' The loop runs over the comment array from index 0, not over Nots, so Nots
                ' entries beyond NotsArr.Length are never drawn.
                For I = 0 To TankData.NotComments.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).
                    Transverse(TransLoop).NotsArr.Length - 1

                    Try
                        ' A not with an empty comment gets NotBorderBrush only when Trackfill is
                        ' set. It always gets a black outline, then the loop moves on without
                        ' reaching the commented styling.
                        If TankData.NotComments.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).
                        Transverse(TransLoop).NotsArr(I).Comment = "" Then

                            Try
                                If SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots Is Nothing = False Then
                                    If Common.CommonAtt.Trackfill Then
                                        g.FillRectangle(NotBorderBrush, SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots(I).Rect)
                                    End If
                                    g.DrawRectangle(Pens.Black, SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots(I).Rect.X,
                                                    SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots(I).Rect.Y,
                                                    SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots(I).Rect.Width,
                                                    SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots(I).Rect.Height)

                                End If
                                ' Continue For skips the commented-not styling below, and it also
                                ' moves on when drawing this not fails.
                                Continue For
                            Catch ex As Exception
                                Continue For
                            End Try

                        End If

                        Try
                            ' Commented Nots always get NotCOMMENTBorderBrush. ShownonScanned
                            ' chooses NotBorderPen for the outline, and black is used otherwise.
                            If ShownonScanned Then
                                If SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots Is Nothing = False Then
                                    g.FillRectangle(NotCOMMENTBorderBrush, SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots(I).Rect)
                                    g.DrawRectangle(NotBorderPen, SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots(I).Rect.X,
                                                    SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots(I).Rect.Y,
                                                    SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots(I).Rect.Width,
                                                    SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots(I).Rect.Height)
                                End If
                            Else
                                ' A failed draw for one commented not is ignored, so the remaining
                                ' Nots are still processed.
                                Try
                                    If SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots Is Nothing = False Then
                                        g.FillRectangle(NotCOMMENTBorderBrush, SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots(I).Rect)
                                        g.DrawRectangle(Pens.Black, SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots(I).Rect.X,
                                                       SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots(I).Rect.Y,
                                                    SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots(I).Rect.Width,
                                                    SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots(I).Rect.Height)
                                    End If
                                Catch ex As Exception
                                End Try

                            End If
                        Catch ex As Exception

                        End Try

                    Catch ex As Exception

                        ' Fallback when the comment lookup throws. The not is filled with
                        ' NotBorderBrush whatever its comment, then outlined in black, and any
                        ' error here is dropped.
                        Try
                            Try
                                If TankData.NotComments.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).
                                Transverse(TransLoop).NotsArr(I).Comment = "" Then
                                    g.FillRectangle(NotBorderBrush, SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots(I).Rect)

                                Else
                                    g.FillRectangle(NotBorderBrush, SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots(I).Rect)

                                End If
                            Catch exz As Exception
                                ' Fills by explicit coordinates instead of the rectangle when the
                                ' lookup above fails again. The result is the same plain
                                ' NotBorderBrush area.
                                g.FillRectangle(NotBorderBrush, SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots(I).Rect.X, SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots(I).Rect.Y,
                                                  SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots(I).Rect.Width, SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots(I).Rect.Height)
                            End Try

                            ' The black outline is drawn after the fill in the fallback path,
                            ' whichever fill branch ran.
                            g.DrawRectangle(Pens.Black, SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots(I).Rect.X,
                                               SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots(I).Rect.Y,
                                               SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots(I).Rect.Width,
                                               SinglePlateStruct.PlateCoor.Trans(TransLoop).Nots(I).Rect.Height)
                        Catch ex2 As Exception

                        End Try

                    End Try

                Next
            Catch ex As Exception

            End Try

        End If
        NoDefectRect.Dispose()

    End Sub

End Class
