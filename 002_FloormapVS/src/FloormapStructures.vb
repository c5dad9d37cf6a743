' Describes plate data as nested value types: a plate holds arrays of track and transverse
' sections, each section holds defect and Nots rectangles, and a defect can carry its own array of
' deep defects. Shared fields keep several plates and one annular plate as global state that any
' code can read or replace.
Imports System.Drawing.Drawing2D

Public Class SinglePlateStruct

    'Structures
    Structure DeepDefect
        Dim Rect As RectangleF
        Dim Loss As Integer
        Dim Channel As Integer
        Dim DefectID As Integer
    End Structure

    Structure Defect
        Dim Rect As RectangleF
        Dim Loss As Integer
        Dim Channel As Integer
        Dim DefectID As Integer
        ''' <summary>
        ''' Like every array field here, this stays Nothing until it is ReDim'd, so callers must
        ''' check it before looping.
        ''' </summary>
        Dim DeepDefect() As DeepDefect
    End Structure

    Structure Nots
        Dim Rect As RectangleF
    End Structure

    Structure SinglePlate
        Dim PlateDimens As RectangleF
        Dim Plate As Integer
        Dim Row As Integer
        Dim PlateLen As Integer
        Dim PlateWidth As Integer
        Dim Scale As Double
        Dim DefectLength As Double
        Dim DefectWidth As Double
        Dim Track() As Tracks
        Dim Trans() As Trans
        Dim PlateRef As String
        Dim PlateOrient As String
        Dim PreviousHScrollBarValue As Integer
        Dim PreviousVScrollBarValue As Integer
        Dim HorScroll As Integer
        Dim VertScroll As Integer
        Dim PrevZoomVal As Integer
        Dim Vacs() As Vacs


    End Structure

    Structure Tracks
        Dim TrackLen As Integer
        Dim TrackWidth As Integer
        Dim Rect As RectangleF
        Dim Defects() As Defect
        Dim Nots() As Nots
    End Structure

    Structure Trans
        Dim Rect As RectangleF
        Dim TrackWidth As Integer
        Dim TrackLength As Integer
        Dim Defects() As Defect
        Dim Nots() As Nots
    End Structure

    Structure Vacs
        ''' <summary>
        ''' Uses integer coordinates, unlike the RectangleF bounds that defects and sections use.
        ''' </summary>
        Dim Rect As Rectangle
        Dim Comment As String
    End Structure

    ''' <summary>
    ''' Assigning one plate to another copies its scalar fields but not its arrays, so after
    ''' TempPlate = PriPlate both share the same Track, Trans and Vacs elements.
    ''' </summary>
    Public Shared PlateCoor As SinglePlate
    Public Shared PriPlate As SinglePlate
    Public Shared SecPlate As SinglePlate
    Public Shared TempPlate As SinglePlate

    Public Shared EditPlate As SinglePlate

End Class

Public Class AnnularStruct

    Structure Annular
        Dim Row As Integer
        Dim Plate As Integer
        Dim PlateViewScale As Double
        Dim Width As Integer
        Dim NoOfAnnulars As Integer
        Dim TankDiameter As Integer

        Dim outerLeft As Integer
        Dim outerRight As Integer
        Dim innerLeft As Integer
        Dim bottom As Integer
        Dim innerRight As Integer
        Dim top As Integer

        ''' <summary>
        ''' Holds a single angle and radius pair, not a list of defects.
        ''' </summary>
        Dim Defects As Defect
    End Structure

    Structure Defect
        Dim Angle As Double
        Dim Radius As Double
    End Structure

    Public Shared AnnPlate As Annular
End Class
