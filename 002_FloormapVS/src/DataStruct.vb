''' <summary>
''' Holds only nested types. Each is a structure, so assignment copies the fields, yet arrays, Font
''' and Bitmap fields still point at the same objects.
''' </summary>
Public Class DataStruct
    ''' <summary>
    ''' Variables are automatically initialised to zero/false or nothing. So easy test for initialisation state:
    ''' Is this a new or a loaded comment if the width and height are both zero then it is a new comment.
    ''' </summary>
    <Serializable>
    Public Structure Comment
        Public X As Integer
        Public Y As Integer
        Public XinMM As Double
        Public YinMM As Double
        Public Width As Integer
        Public Height As Integer
        Public Text As String
        ''' <summary>
        ''' Font is a reference type; copying the structure shares one Font, so disposing it through
        ''' one copy affects the other.
        ''' </summary>
        Public Font As Font
    End Structure

    <Serializable>
    Public Structure ShapeList
        Public Shapes() As Shape
    End Structure

    <Serializable>
    Public Structure Plate
        Public ID As Integer '//ID
        Public Row As Integer '//Row
        Public PlateNumber As Integer '//PlateNumber
        Public [Operator] As String '//Oprator
        Public Dates As String '//Dates
        Public PlateOrientation As String '//Plate Orientation
        Public TankDatum As String '//Tank Datum
        Public PlateWidth As Double '//Plate Width
        Public PlateLength As Double '//Plate Length
        Public NoOfTracks As Integer '//: No of Tracks
        Public ScanMethod As String '//:ScanMethod
        Public NoOfTransverseTracks As Integer '//: No of Transverse Tracks
        Public SideOffset As Integer '//: Side Offset
        Public CustomNumbering As String
        Public Track() As DataStruct.Track
        Public Transverse() As DataStruct.Trans
        Public PercentageOffset As Integer
        Public PercentageOffsetTop As Integer
        Public PercentageOffsetBottom As Integer
        Public Vacuum() As DataStruct.VacBox
        Public PatchPlate() As Patch
        Public UTProveUp() As DataStruct.RectangleInformation
        Public DefectPoly As DataStruct.AnnularPoly()
        Public Loaded_TopSurface As Boolean
        Public Loaded_BottomSurface As Boolean
        Public OffsetX As Single
        Public OffsetY As Single
        Public DefectRectangles As DataStruct.RectangleInformation()
        Public FloormapDataWidth As Integer
        Public FloormapDataWidthOffset As Single
    End Structure

    <Serializable>
    Public Structure Info
        Public Row As Integer '//Row
        Public Plate As Integer '//Plate
        Public Track As String '//Track
        Public Loss As Integer '//Loss
    End Structure

    <Serializable>
    Public Structure MPI
        ''' <summary>
        ''' These are plain fields. Nothing here keeps SweepAngle consistent with StartAngle and
        ''' EndAngle, so update all three together.
        ''' </summary>
        Public StartAngle As Double
        Public EndAngle As Double
        Public Comment As String
        Public SweepAngle As Double
    End Structure

    ''' <summary>
    ''' Initialised to empty.
    ''' </summary>
    <Serializable>
    Public Structure RectangleInformation
        ''' <summary>
        ''' StartPt, EndPt and Rect are stored separately; changing one does not move the others.
        ''' </summary>
        Public StartPt As PointF
        Public EndPt As PointF
        Public Rect As RectangleF
        Public Comment As String
        ''' <summary>
        ''' Spelling is kept as is. The field name is part of the serialized form, so renaming it
        ''' stops older saved data mapping here.
        ''' </summary>
        Public Rotaton As Integer
        Public UTValue As Single
        Public PercentageLoss As Integer
        ''' <summary>
        ''' UnValidated is 0, so a new or zeroed rectangle starts unvalidated.
        ''' </summary>
        Public Validate As Validation
        Public TopSurfaceSum As Double
        Public Sum As Double
        Public Max As Integer
        Public Average As Double
        Public NumberOfDefectPixels As Integer
        Public AreaofDefectPixels As Single
        Public CentreOfDefect As PointF
        Public TopSurfaceAverage As Double
        ''' <summary>
        ''' Left at Date's default value until assigned.
        ''' </summary>
        Public DateAdded As Date
        Public DateModified As Date
    End Structure

    <Serializable>
    Public Structure VacBox
        Public Side As Integer
        Public X1 As Integer
        Public X2 As Integer
        Public Y1 As Integer
        Public Y2 As Integer
        Public Caption As String
    End Structure

    <Serializable>
    Public Structure TransNots
        Public ID As Integer
        Public TrackNumber As Integer
        Public Start As Integer
        Public Ends As Integer
    End Structure

    <Serializable>
    Public Structure TransDefect
        Public Channel As Integer
        Public Distance As Integer
        Public Loss As Integer
        Public TopOrBottom As Integer
        Public Type As String
    End Structure

    <Serializable>
    Public Structure Trans
        Public IsVirtual As Boolean
        Public ID As Integer
        Public DistanceX As Integer
        Public DistanceY As Integer
        Public Length As Integer
        Public ScanDirection As String
        Public DefectArr() As DataStruct.TransDefect
        Public NotsArr() As DataStruct.TransNots
    End Structure

    <Serializable>
    Public Structure Nots
        Public ID As Integer
        Public TrackNumber As Integer
        Public Start As Integer
        Public Ends As Integer
        
    End Structure

    <Serializable>
    Public Structure Defect
        Public Channel As Integer
        Public Distance As Integer
        Public Loss As Integer
        Public TopOrBottom As Integer
        Public Type As String
        Private _p1 As Integer

        Sub New(p1 As Integer)
            _p1 = p1
        End Sub
    End Structure

    <Serializable>
    Public Structure Track
        Public IsVirtual As Boolean
        Public ID As Integer
        Public NoOfReadings As Integer
        Public Length As Integer
        Public X1 As Integer
        Public Y1 As Integer
        Public X2 As Integer
        Public Y2 As Integer
        Public Overlap As Integer
        Public DefectArr() As DataStruct.Defect
        Public NotsArr() As DataStruct.Nots
    End Structure

    <Serializable>
    Public Structure Polygon
        Public Poly() As Point
        Public Loss As Integer
        Public Type As String
        Public SurfaceOrigin As SurfaceSetting.SurfaceDataSetting
    End Structure

    <Serializable>
    Public Structure DeepDefect
        Public Channel As Integer
        Public Distance As Integer
        Public Loss As Integer
        Public TopOrBottom As Integer
        Public Type As String
    End Structure

    <Serializable>
    Public Structure Annular_tracks
        Public platelength As Integer
        Public plateWidth As Integer
        Public Radius As Integer
        Public Height As Integer
        Public SideOffset As Integer
        Public Theta As Double
        Public StartCorner As Integer
        Public NoOfTracks As Integer
        Public FloormapDataWidth As Integer
        Public FloormapDataWidthOffset As Single
        Public Annular_number As Integer
        Public IsPlateAbove As Boolean '//does the annular plate stack over the floor plates
        Public NoOfPlates As Integer '//How many annular plates around the annulus
        Public Width As Integer '//width in mm
        Public AngleOffset As Double '//how many degreees offset from north ?
        Public InnerDiameter As Integer
        Public YOffset As Integer
        Public XOffset As Integer
        Public Annular_track() As DataStruct.Track
        Public PercentageOffset As Integer
        Public UTProveUp() As DataStruct.RectangleInformation
        Public DefectRectangles() As DataStruct.RectangleInformation
    End Structure
    ''' <summary>
    ''' The individual Annular Plate dataset
    ''' </summary>
    <Serializable>
    Public Structure Annular
        Public IsPlateAbove As Boolean '//does the annular plate stack over the floor plates
        Public NoOfPlates As Integer '//How many annular plates around the annulus
        ''' <summary>
        ''' Double, while Annular_tracks.Width is Integer; copying across drops the fraction.
        ''' </summary>
        Public Width As Double '//width in mm
        Public AngleOffset As Double '//how many degreees offset from north ?
        Public InnerDiameter As Double
        Public YOffset As Double
        Public XOffset As Double
        Public Defect() As DataStruct.AnnularDefect
        Public r() As DataStruct.AnnularPoly
        Public MPI() As DataStruct.MPI
        Public Condition() As Integer
        Public CustomNumbering As String
    End Structure
    ''' <summary>
    ''' The geometric definition of an individual annular defect.
    ''' </summary>
    <Serializable>
    Public Structure AnnularDefect
        Public AnnularNumber As Integer
        Public Y As Double
        Public X As Double
        Public Angle As Double
        Public Radius As Double
        Public Loss As Integer
        Public Type As String
        'annular defect store position data in mm values that are independent of zoom level i,e ZoomPercent = 100%
    End Structure

    ''' <summary>
    ''' The dataset of defects (polygons) associated with an individual Annular plate
    ''' </summary>
    <Serializable>
    Public Structure AnnularPoly
        ''' <summary>
        ''' index of object in annular plate array
        ''' </summary>
        Public PolyNumber As Integer
        ''' <summary>
        ''' dynamically generated, four Points values of Polygon data to be used to draw plate
        ''' </summary>
        Public Poly() As Polygon
    End Structure
    ''' <summary>
    ''' Centre annular data. Essentially a collection of annular plates. Also drawing offset.
    ''' </summary>
    <Serializable>
    Public Structure Outer_Annulars
        Public Annular() As DataStruct.Annular 'Each individual annular plate definitions
    End Structure
    <Serializable>
    Public Structure Outer_Annulars_track_data
        Public Annular() As DataStruct.Annular_tracks 'Each individual annular plate definitions
    End Structure
    ''' <summary>
    ''' To access the defect information in a Summary report
    ''' </summary>
    Public Enum Validation
        UnValidated = 0
        Validated = 1
    End Enum
    <Serializable>
    Public Structure Row
        Public ID As Integer
        Public NoOfPlatesInRow As Integer
        Public Plates() As DataStruct.Plate
    End Structure


    <Serializable>
    Public Structure DefectStats
        Public S010 As Integer
        Public S1020 As Integer
        Public S2030 As Integer
        Public S3040 As Integer
        Public S4050 As Integer
        Public S5060 As Integer
        Public S6070 As Integer
        Public S7080 As Integer
        Public S8090 As Integer
        Public S90100 As Integer
        Public PreviousPercentage As Integer
        Public CurrentPercentage As Integer
        Public PreviousPercentage_Annular As Integer
        Public CurrentPercentage_Annular As Integer
    End Structure
    ''' <summary>
    ''' Main data structure that holds all data for a samll tank. Or a normal tank floor with no options.
    ''' </summary>
    <Serializable()>
    Public Structure Tank
        Public MachineUsed As Common.MachineType
        Public Company As String
        Public Client As String
        Public Location As String
        Public TankID As String
        Public TotalNoOfPlates As Integer
        Public TotalNoOfRows As Integer
        Public NewDataType As Boolean
        Public [Operator] As String
        Public EquipmentSerial As String
        Public InspDate As String

        ''' <summary>
        ''' Nothing in a New Tank. ReDim before indexing, and treat Nothing as no rows.
        ''' </summary>
        Public Row() As DataStruct.Row
        Public Annular As DataStruct.Annular
        Public Stats As DataStruct.DefectStats
        Public RowPlateNumbering As Boolean
        Public RowPlateRasterText As Boolean
        Public RowPlateCUSTOMText As Boolean
        Public Comments() As DataStruct.Comment
        Public shapes As DataStruct.ShapeList
        Public StatData As DataStruct.stats

        ''' <summary>
        ''' Jpg titlepage print logo to be used as background in report
        ''' </summary>
        Public ReportLogo As Bitmap '//title page Logo REad in

        ''' <summary>
        ''' Converting a Double with CInt rounds half to even: 12.5 becomes 12, 13.5 becomes 14.
        ''' </summary>
        Public ManwayDiameter As Integer 'make manwayDiameter integer as before it was causing Bugs in calculations and equipment serial 


        ''' <summary>
        ''' Single. A stored 1.1 widens to a slightly different Double and is unequal to the literal
        ''' 1.1; compare with 1.1F or a tolerance.
        ''' </summary>
        Public FileVersion As Single ' File Version number
    End Structure

    <Serializable>
    Public Structure TankSave
        Public Company As String
        Public Client As String
        Public Location As String
        Public TankID As String
        Public TotalNoOfPlates As Integer
        Public TotalNoOfRows As Integer
        Public NewDataType As Boolean
        Public [Operator] As String
        Public EquipmentSerial As String
        Public InspDate As String

        Public Annular As DataStruct.Annular
        Public Stats As DataStruct.DefectStats
        Public RowPlateNumbering As Boolean
        Public Comments() As DataStruct.Comment
        Public shapes As DataStruct.ShapeList
        Public StatData As DataStruct.stats

        ''' <summary>
        ''' Jpg titlepage print logo to be used as background in report
        ''' </summary>
        Public ReportLogo As Bitmap '//title page Logo REad in

        Public ManwayDiameter As Integer 'make manwayDiameter integer as before it was causing Bugs in calculations and equipment serial 


        Public FileVersion As Single ' File Version number
    End Structure

    <Serializable>
    Public Structure TankThickness
        Public Thickness As Double
        Public Annular_Thickness As Double
    End Structure

    
    <Serializable>
    Public Structure stats

        Public a20To30() As Info
        Public a30To40() As Info
        Public a40To50() As Info
        Public a50To60() As Info
        Public a60To70() As Info
        Public a70To80() As Info
        Public a80To90() As Info
        Public a90To100() As Info

    End Structure
    <Serializable>
    Public Structure Patch
        Public StartPt As PointF
        Public EndPt As PointF
        Public X As Single
        Public Y As Single
        Public Height As Single
        Public Width As Single
        Public Comment As String
        Public Rotaton As Integer
        ''' <summary>
        ''' Inside DataStruct, Patch names this structure, so the Patch class's enum needs the
        ''' Global path.
        ''' </summary>
        Public PatchShape As Global.FloormapVS.Patch.PatchShape
    End Structure
End Class
