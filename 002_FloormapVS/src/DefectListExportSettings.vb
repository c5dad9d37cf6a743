''' <summary>
''' Holds the options for a defect-list export; defaults are both surfaces, ExportMode.Everything,
''' CSV output, a 20 to 100 threshold range and index 0 for the plate, row and annular selections.
''' </summary>
<Serializable>
Public Class DefectListExportSettings
    Implements ICloneable
    Public Enum ExportMode
        AllPlates = 0
        SinglePlate = 1
        AllAnnulars = 2
        SingleAnnular = 3
        Everything = 4
    End Enum
    Public Property SurfaceDefectsToShow As Common.SurfaceType = Common.SurfaceType.Both
    Public Property MinThreshold As Integer = 20
    Public Property WhatToExport As ExportMode = ExportMode.Everything
    Public Property ExportFormat As Form1.ExportType = Form1.ExportType.CSV
    Public Property MaxThreshold As Integer = 100
    Public Property SelectedPlate As Integer = 0
    Public Property SelectedRow As Integer = 0
    Public Property SelectedAnnular As Integer = 0

    Public Function Clone() As Object Implements ICloneable.Clone
        If Object.ReferenceEquals(Me, Nothing) Then
            Return Nothing
        End If

        ' MemberwiseClone makes a shallow copy, so the integer and ExportMode values are copied
        ' outright and changing them on the clone leaves this instance unchanged.
        Return DirectCast(Me.MemberwiseClone(), DefectListExportSettings)
    End Function
End Class
