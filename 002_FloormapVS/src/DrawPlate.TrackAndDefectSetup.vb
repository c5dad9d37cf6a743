' Sets track width, real defect size and defect size scaled for drawing through ByRef parameters,
' chosen by CommonAtt.MachineUsed. One overload serves floor plates by row and plate index, the
' other annular tracks by index. Only the FM3D branch reads those indexes, taking the track width
' from that item's floormap data width. SPS and every other machine get a fixed 250 track width
' and 15 defect width.
Imports System.Math

Partial Public Class DrawPlate
  Inherits FillGraphicData

  ''' <summary>
  ''' Every branch overwrites all five ByRef outputs, so callers need not initialise them.
  ''' </summary>
  Public Sub SetupTrackAndDefects(ByRef RowIndex As Integer,
                                  ByVal PlateIndex As Integer,
                                  ByRef TrackWidth As Integer,
                                  ByRef DefectLength As Double,
                                  ByRef DefectWidth As Double,
                                  ByRef ScaledDefectLength As Double,
                                  ByRef ScaledDefectWidth As Double,
                                  ByVal Scale As Double)

    Select Case CommonAtt.MachineUsed
      Case MachineType.SPS
        TrackWidth = 250
        DefectLength = CommonAtt.DefectLength
        DefectWidth = 15
        ScaledDefectLength = CDbl(CDec(15 * Scale))
        ' With Scale 0.5 this gives 250 * 0.5 / 16 = 7.8125, and the scaled length 15 * 0.5 = 7.5;
        ' the scaled length uses the fixed 15, not DefectLength.
        ScaledDefectWidth = CDbl(CDec(TrackWidth * Scale) / 16)

      Case MachineType.FM3D
        TrackWidth = TankData.Tank.Row(RowIndex).Plates(PlateIndex).FloormapDataWidth
        ' A plate whose data width is zero or negative falls back to the common 3D track width.
        If TrackWidth <= 0 Then TrackWidth = CommonAtt.TrackWidth3D
        DefectWidth = CommonAtt.DefectWidthinMM_3D
        DefectLength = CommonAtt.DefectLengthinMM_3D
        ScaledDefectLength = CDbl(CDec(CommonAtt.DefectLengthinMM_3D * Scale))
        ' Unlike the other scaled values, this one is not converted through Decimal.
        ScaledDefectWidth = (DefectWidth * Scale)

      ' Machines other than SPS and FM3D get the same values as SPS.
      Case Else
        TrackWidth = 250
        DefectLength = CommonAtt.DefectLength
        DefectWidth = 15
        ScaledDefectLength = CDbl(CDec(15 * Scale))

        ScaledDefectWidth = CDbl(CDec(TrackWidth * Scale) / 16)

    End Select

  End Sub
  ''' <summary>
  ''' AnnularIndex is read only in the FM3D branch.
  ''' </summary>
  Public Sub SetupTrackAndDefects(ByRef AnnularIndex As Integer, ByRef TrackWidth As Integer,
                                   ByRef DefectLength As Double,
                                   ByRef DefectWidth As Double,
                                   ByRef ScaledDefectLength As Double,
                                   ByRef ScaledDefectWidth As Double,
                                   ByVal Scale As Double)

    Select Case CommonAtt.MachineUsed
      Case MachineType.SPS
        TrackWidth = 250
        DefectLength = CommonAtt.DefectLength
        DefectWidth = 15
        ScaledDefectLength = CDbl(CDec(15 * Scale))
        ScaledDefectWidth = CDbl(CDec(TrackWidth * Scale) / 16)

      Case MachineType.FM3D
        ' Like the plate overload, an annular whose data width is zero or negative takes the
        ' common 3D track width instead.
        TrackWidth = TankData.Annular_tracks.Annular(AnnularIndex).FloormapDataWidth
        If TrackWidth <= 0 Then TrackWidth = CommonAtt.TrackWidth3D
        DefectWidth = CommonAtt.DefectWidthinMM_3D
        DefectLength = CommonAtt.DefectLengthinMM_3D
        ScaledDefectLength = CDbl(CDec(CommonAtt.DefectLengthinMM_3D * Scale))
        ScaledDefectWidth = (DefectWidth * Scale)

      Case Else
        TrackWidth = 250
        DefectLength = CommonAtt.DefectLength
        DefectWidth = 15
        ScaledDefectLength = CDbl(CDec(15 * Scale))
        ScaledDefectWidth = CDbl(CDec(TrackWidth * Scale) / 16)
    End Select

  End Sub


End Class
