' Places one track rectangle of a plate horizontally, with tracks laid from the plate's right edge
' toward its left. The first track is offset from the right edge, and each later track steps left
' from the one before it, so tracks are handled in index order. Only Rect.X is set, from the
' stored plate at the 1-based RowIndex and PlateIndex.
Imports FloormapVS.CommonTASKs

Partial Public Class DrawPlate
	Inherits FillGraphicData

#Region "Helper Functions"

    '===============================================================================
    ' Procedure Name:       OverlapPlateRight
    ' Abstract:				This proc will calculate right rects of plate if there is
    '                       overlap in pipe
    '
    '===============================================================================
    Private Sub OverlapPlateRight(ByRef RowIndex As Integer, ByRef PlateIndex As Integer, ByRef Plate As SinglePlateStruct.SinglePlate,
									   ByRef TrackLoop As Integer, PlateLeft As Integer, PlateRight As Integer, ScaledTrackWidth As Double, scale As Double, IsPrinting As Boolean)
        ' The first track is anchored to the plate's right edge; every later track is placed
        ' relative to the one before it.
        If TrackLoop = 0 Then
            If Common.CommonAtt.MachineUsed = MachineType.VS2 Then
                Plate.Track(TrackLoop).Rect.X = PlateRight - ScaledTrackWidth - TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset * scale

            Else
                ' This branch and its else together give an inset of max(min(Y2, X1), SideOffset).
                ' For example, Y2=8, X1=12 and SideOffset=5 give an inset of 8.
                If TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Y2 <= TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).X1 Then
                    If TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Y2 > TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset Then
                        ' Example: PlateRight=500, ScaledTrackWidth=40, Y2=8 and scale=2 give
                        ' 500-40-16=444.
                        Plate.Track(TrackLoop).Rect.X = PlateRight - ScaledTrackWidth - TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Y2 * scale
                    Else
                        Plate.Track(TrackLoop).Rect.X = PlateRight - ScaledTrackWidth - TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset * scale
                    End If


                ElseIf TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).X1 > TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset Then

                    Plate.Track(TrackLoop).Rect.X = PlateRight - ScaledTrackWidth - TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).X1 * scale
                Else

                    Plate.Track(TrackLoop).Rect.X = PlateRight - ScaledTrackWidth - TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset * scale
                End If
            End If
        ElseIf Common.CommonAtt.MachineUsed = MachineType.VS2 Then
            ' On VS2 machines, tracks sit edge to edge with no overlap.
            Plate.Track(TrackLoop).Rect.X = Plate.Track(TrackLoop - 1).Rect.X - ScaledTrackWidth
        Else
            ' The overlap pulls the track back right. Example: previous X=444, width 40,
            ' Overlap=3, scale=2 gives 444-40+6=410.
            Plate.Track(TrackLoop).Rect.X = Plate.Track(TrackLoop - 1).Rect.X - ScaledTrackWidth + TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Overlap * scale
        End If
        'Code added to Take Care of the SideOffset Parameter 5 Oct 2017
        If Plate.Track(TrackLoop).Rect.X < PlateLeft Then
            ' A track that would start left of the plate is pinned to the plate's left edge, inset
            ' by the side offset.
            Plate.Track(TrackLoop).Rect.X = PlateLeft + TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset * scale
        End If
    End Sub

#End Region
End Class
