''' <summary>
''' Holds the enum of surface data choices, each with a fixed value.
''' </summary>
Public Class SurfaceSetting
    Public Enum SurfaceDataSetting
        TopAndBottom = 150
        Bottom = 0
        Top = 100
        ProveUp = 200
    End Enum
End Class
