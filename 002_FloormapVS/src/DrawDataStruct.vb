''' <summary>
''' Nested structures hold the drawable floor map of one tank. A Tank has rows of plates, and each
''' plate has track and transverse strips carrying defect rectangles and coloured rectangles, plus
''' annular-ring geometry, screen coordinates and a scale. GraphicsData keeps several shared Tank
''' values, one for each view. Copying a Tank copies its fields, but the arrays inside still refer
''' to the same elements.
''' </summary>
Public Class DrawStruct
    Structure NotVec
        Dim NotRect As RectangleF
        Dim Notcolour As Color
    End Structure
    Structure Defects
        Implements IComparable(Of Defects)

        Dim PercentageTopSurface As Byte
        Dim Rect As RectangleF
        Dim Loss As Integer
        Dim Channel As Integer
        Dim DefectID As Integer

        ''' <summary>
        ''' Orders defects by Loss alone, smallest first when sorted. Math.Sign reduces the
        ''' difference to -1, 0 or 1, so losses 12 and 40 give -1, and equal losses give 0 whatever
        ''' the other fields hold.
        ''' </summary>
        Public Function CompareTo(other As Defects) As Integer Implements IComparable(Of Defects).CompareTo
            Return Math.Sign(Loss - other.Loss)
        End Function

    End Structure
    Structure Transverse
        Dim TransRect As RectangleF
        Dim TransDefect() As Defects
        Dim NotArr() As NotVec
    End Structure
    Structure Track
        Dim Rect As RectangleF
        Dim TrackDefect() As Defects
        Dim NotArr() As NotVec
    End Structure
    Structure Plate
        Dim PlateRect As RectangleF
        Dim BackColour As Color
        Dim TrackArr() As Track
        Dim TransArr() As Transverse
    End Structure
    Structure Annular
        Dim IsPlateAbove As Boolean
        Dim NoOfAnnulars As Double
        Dim PtInner() As Point
        Dim PtOuter() As Point
        Dim InnerDiameter As Double
    End Structure
    Structure Annular_track_data
        Dim PlateRect As RectangleF
        Dim BackColour As Color
        Dim TrackArr() As Track
    End Structure
    Structure Row
        Dim PlateArr() As Plate
        Dim NoOfPlatesInRow As Integer
        Dim RowLength As Integer
    End Structure
    Structure Tank
        Dim Row() As Row
        Dim TankDiameter As Double
        Dim TankSide As Double
        Dim TankTop As Double
        Dim TankBottom As Double
        Dim TankSideOffset As Double
        Dim Annular As Annular
        Dim Coordinates As RegionCoordinates
        Dim Scale As Double
        Dim Annular_data() As Annular_track_data
    End Structure
End Class

Public Class RegionCoordinates
    ''' <summary>
    ''' Because this field is shared, every RegionCoordinates instance, including the one in each
    ''' Tank.Coordinates, reads and writes this single set of values.
    ''' </summary>
    Public Shared Coor As CoorStruct

    Public Structure CoorStruct
        Dim CentreX As Double
        Dim CentreY As Double
        Dim CtrlLeft As Double
        Dim CtrlRight As Double
        Dim CtrlWidth As Double
        Dim CtrlTop As Double
        Dim CtrlBottom As Double
        Dim CtrlHeight As Double
    End Structure
End Class

'Graphics Data only
Public Class GraphicsData
    Inherits DrawStruct

    ''' <summary>
    ''' Each view has its own process-wide Tank. Assigning one to another copies the scalar fields
    ''' but leaves both sharing the same row, plate and annular arrays.
    ''' </summary>
    Public Shared DrawData As Tank
    Public Shared DrawDataZoom As Tank
    Public Shared DrawDataTemp As Tank
    Public Shared DrawDataSmallTank As Tank
    Public Shared VacTank As Tank
    Public Shared ComparasonTankPRI As Tank
    Public Shared ComparasonTankSEC As Tank
    Public Shared LayoutTank As Tank

End Class
