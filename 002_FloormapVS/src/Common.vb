Imports Newtonsoft
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization
''' <summary>
''' Holds the program-wide settings and drawing state in the shared CommonAtt, plus the enums and
''' small structures those settings use.
''' </summary>
Public Class Common

    ''' <summary>
    ''' CommonAtt is a Shared field of a value type, so CommonAtt.Member = x changes the shared
    ''' state in place. Assigning CommonAtt to a variable copies every instance field, but bitmaps,
    ''' fonts, arrays and other reference members in that copy still point to the same objects.
    ''' </summary>
    Public Shared CommonAtt As CommonAttributes

    Public Enum ImportType
        Plate
        Tank
    End Enum

    ''' <summary>
    ''' Members are numbered from 0 in declared order, so an unset CurrentImportResolution reads as
    ''' is_5x6. Inserting or reordering members changes the meaning of numbers already held or
    ''' saved.
    ''' </summary>
    Public Enum ImportResolution
        is_5x6
        is_10x10
        is_15x15
        is_20x20
    End Enum
    <Serializable()>
    Public Structure Settings
        Dim CurrentUnits As Unit
    End Structure
    ''' <summary>
    ''' Serialization writes only instance fields. Const members and Shared members such as
    ''' HorScaleBMP and DataSet are not part of a serialized value.
    ''' </summary>
    <Serializable()>
    Public Structure CommonAttributes
        Public AssemblyName As String
        ''' <summary>
        ''' Single cannot hold 6.3 exactly, so comparing these constants with a Double 6.3 gives
        ''' False. Compare them as Single or with a tolerance.
        ''' </summary>
        Public Const VERSION_NUMBER As Single = 6.3
        Public Const VERSION_NUMBER_2000 As Single = 6.3
        Public Const Vendor As String = ""
        Public Const Title As String = "Milabex Inspection Mapping System"
        Public Const TitleSmall As String = "SIMS"
        Public Colour_BackColour As Color
        Public Colour_ForeColourLight As Color
        Public Colour_ForeColourDark As Color
        Public Colour_ButtonColour As Color
        Public Colour_SelectedButtonColour As Color
        Public Colour_GroupBoxBackColour As Color
        Public Colour_GroupBoxForeColour As Color

        Public Const Overlap_default As Integer = 10

        Public ExportOptions As DefectListExportSettings

        Public Const RadiusDivisor As Integer = 100
        Public Const BatchSize As Integer = 64
        Public Const NumberOfBatches As Integer = 4
        ''' <summary>
        ''' ConvertedFileExtension repeats this value as a separate constant, so changing one leaves
        ''' the other as it was.
        ''' </summary>
        Public Const Extension_FM3D_Top As String = ".FM3top"
        Public Const Extension_FM3D_Bot As String = ".FM3bot"
        ''' <summary>
        ''' The leading backslash lets this be appended to a directory that has no trailing
        ''' separator. Passed to Path.Combine, it counts as rooted and the first path is dropped.
        ''' </summary>
        Public Const ImporterDir As String = "\Floormap3DExporter"
        Public Const ConvertedFileExtension As String = ".FM3top"
        Public Const TempFolder As String = "TEMP_EXPORT"
        Public TempFileLocation_3D As String
        Public TrackToMove_Index As Integer
        Public MoveTrackDirection As MoveTrackDirection
        Public CustomisePlateText As Boolean
        Public CustomisePlate_Curent_Count As Integer
        Public CustomisePlate_Curent_Row As Integer
        Public CustomisePlate_Curent_Plate As Integer

        Public DrawUTProveUps As Boolean

        Public CurrentUnits As Unit
        Public PreviousUnits As Unit
        Public UnitTxt As String
        Public dp As Integer
        Public Const dp_inch As Integer = 3
        Public Const dp_mm As Integer = 0

        Public LabelText_PlateView As String
        Public LabelText_PlateView_NotMessage As String
        Public LabelText_EditPlateView As String
        Public MeasurePatchPlateCentre As Boolean

        Public NotForeColor As Color
        Public NotBackColor As Color
        Public NotCOMMENTForeColor As Color
        Public NotCOMMENTBackColor As Color
        ''' <summary>
        ''' Any value joined with this separator must not contain it itself, or splitting on it
        ''' gives more parts than were joined.
        ''' </summary>
        Public Const SplitString As String = " -*=*- "
        Public Const DefaultZoomValue As Integer = 6
        Public SnapTo_top As Boolean
        Public SnapTo_left As Boolean
        Public Snap_top_sides As Boolean
        Public Snap_left_sides As Boolean
        Public Snap As Boolean
        Public DefectsInFillGraphicsData As Boolean
        Public mm_of_defect_to_remove As Integer
        Public mm_of_defect_to_remove_count As Integer
        Public fifteen_mm_of_defect_to_remove_count As Integer
        Public Select_Plate_Move_Method As Integer
        Public LayoutRow_SnapTo As Integer
        Public LayoutPlate_SnapTo As Integer
        Public no_defects_in_plate_temp As Integer

        Public Const NotAvailableString As String = "-=-NOT_AVAILABLE_PLATE-=-"
        Public Const DefaultWidth As Integer = 1000

        Public importThreshold As Integer

        Public Const Temp_DIR As String = "Temp_SIMS"
        Public Const Pictures_filename As String = "Pictures.dat"

        ''' <summary>
        ''' 0.005 is 0.5 percent as a fraction; applied to 1000, for example, it gives 5.
        ''' </summary>
        Public Const PlateLockPercentage As Single = 0.005
        Public DrawPatchesOnTanks As Boolean
        Public Const DefectDraw_Offset_Correction As Double = 7.5
        Public Show_Picture_references As Boolean
        Public Annular_type As Integer
        Public annular_ring_number As Integer

        Public OverrideImport_Flag As Boolean
        Public OverrideImport_DirectoryString As String

        Public Log As String
        Public EditPlateScale As Double
        Public EditOffsetX As Integer
        Public EditOffsety As Integer

        Public FilterOn As Boolean
        Public Const FilterThreshold As Integer = 4
        ''' <summary>
        ''' As a multiplier, 1.15 adds 15 percent; for example, 200 becomes 230.
        ''' </summary>
        Public Const AveragingRatio As Single = 1.15
        Public ToInches As Boolean
        Public Trackfill As Boolean
        Public NorthAngle As Integer
        Public ShowNorth As Boolean
        Public PrintPreview As Boolean
        Public NoLogo As Boolean
        Public AboutSplash As Boolean
        Public InitSuccessful As Boolean
        Public TimerExit As Boolean
        Public LoadFlag As Boolean

        Public CompMouseX As Integer
        Public CompMouseY As Integer

        Public CompPlateOffsetX As Integer
        Public CompPlateOffsetY As Integer

        Public CompMaxDefecs As Boolean

        Public CommonFont As System.Drawing.Font

        Public NumberOfChannelsToConsume As Integer
        Public DefectWidthinMM As Integer
        Public SideOffset As Integer
        Public Const TrackWidth As Integer = 250
        Public Const TrackWidth_3D As Integer = 300
        Public TrackWidth_Draw As Integer
        Public Const SideOffset_3D As Integer = 10
        Public Const SideOffset_VS2i As Integer = 25
        ''' <summary>
        ''' 4.6875 is 75/16, so it is exact as a Double and its multiples carry no rounding error;
        ''' for example, 64 × 4.6875 is exactly 300.
        ''' </summary>
        Public Const DefectWidthinMM_3D_Physical As Double = 4.6875
        Public Const DefectWidthinMM_VS2i As Double = 15
        Public DefectWidthinMM_3D As Double
        Public TrackWidth3D As Integer
        Public CaptureInterval_3D As Integer
        Public CurrentImportResolution As ImportResolution
        Public DefectLengthinMM_3D As Single
        Public defect_offset_3D As Double
        Public DefaultStartOffset_3D As Integer
        Public NotJumpTrigger_3D As Integer
        Public NumberOfChannels_3D As Integer
        Public ChannelStart_3D As Integer
        Public ChannelEnd_3D As Integer
        Public NumberOfReadingsPerDefectBlock_3D As Integer

        Public DataDivisor_3D As Single
        Public CurrentSurface_3D As SurfaceType


        Public PrintoutSurfaceText As String
        Public PrintTankIdentifyTopBottomInformation As Boolean
        Public PrintPlateTopAndBottom As Boolean
        Public PrintPlateTop As Boolean
        Public PrintPlateBottom As Boolean
        Public PrintTankopAndBottom As Boolean
        Public PrintTankTop As Boolean
        Public PrintTankBottom As Boolean

        Public MachineUsed As MachineType
        Public Const DeviceFM2000 As String = "Floormap 2000"
        Public Const DeviceFMVS As String = "FloormapVS"

        Public defect_offset As Double

        Public DefectSelectionPoint_StartMM As Point
        Public DefectSelectionPoint_EndMM As Point
        Public DefectSelectionPoint_StartForDrawing As Point
        Public DefectSelectionPoint_EndForDrawing As Point
        Public DefectSelectionPoint_InitialForDrawing As Point

        Public DefectSelectionRect As Rectangle
        Public DefectSelectionRect_Prev As Rectangle

        Public ScrollOffsetX As Double
        Public ScrollOffsetY As Double
        Public ScrollOffsetX_Tank_temp As Double
        Public ScrollOffsetY_Tank_temp As Double
        Public prev_tabcontrol1_selected_index As Double
        Public DeleteAreaOfDefects As Boolean
        Public SurfaceOrigin_AreaOfDefects As Boolean
        Public SurfaceOrigin_WindowType As EditSurface.DefectChange_WindowOption
        Public graphics_Toggle As Integer
        Public SurfaceOriginApplyVal As SurfaceSetting.SurfaceDataSetting

        Public CentreRow As Integer
        Public MaxPlatesInLongestRow As Integer
        Public TotalMaxLength As Double
        Public TotalMaxLengthToUse As Double
        Public ScaledTotalMaxLength As Double
        Public DefectCheck As Boolean

        Public DefectLength As Double
        Public DefectWidth As Double

        Public Scale As Double
        Public ZoomFactor As Double
        Public ZoomFactor_Tank_Temp As Double

        Public Const DefectPercentage As Integer = 20

        Public Const RefHatchStyle As System.Drawing.Drawing2D.HatchStyle = System.Drawing.Drawing2D.HatchStyle.DarkUpwardDiagonal
        Public RefColour As Color
        Public TrackColour As Color
        Public TrackColourTransparent As Color
        Public PlateColour As Color
        Public CoordinateText As Color
        Public MinLossThreshold As Integer
        Public MaxLossThreshold As Integer

        Public XAnnularOffset As Double
        Public YAnnularOffset As Double

        Public InnerDiameter As Double
        Public BloatedDefectSize As Integer
        Public ShowBloatedDefects As Boolean
        Public ShowMaxTrack As Boolean
        Public ShowMaxTrackPrint As Boolean
        Public DrawTracksCheckBox As Boolean
        Public DrawTankPlateReference As Boolean
        Public RowPlateText As Boolean
        Public ShowReference As Boolean
        Public AppruancesCheck As Boolean
        Public TextCheck As Boolean

        ''' <summary>
        ''' These Shared members exist once for the whole program, not once per CommonAttributes
        ''' value. Copying CommonAtt does not copy them, and a copy cannot hold its own scale
        ''' bitmaps.
        ''' </summary>
        Public Shared HorScaleBMP As Bitmap
        Public Shared HScaleIsDrawn As Boolean
        Public Shared PrevHScalePos As Integer
        Public Shared VertScaleBMP As Bitmap
        Public Shared VScaleIsDrawn As Boolean
        Public Shared PrevVScalePos As Integer
        Public DrawAnnularPlate As Boolean

        Public NewHScroll As Integer
        Public NewVScroll As Integer

        ''' <summary>
        ''' MouseEventArgs members start as Nothing. Read X or Y only after one has been assigned.
        ''' </summary>
        Public Pic3Mouse As MouseEventArgs
        Public Pic3Mouse_previous As MouseEventArgs

        Public PlateMouseX As Integer
        Public PlateMouseY As Integer

        Public DrawCompare As Boolean 'to signify the display of 2 tanks side by side

        Public ShowTankDatum As Boolean

        Public WithoutAnnularsBMP As Bitmap
        Public FSBMP As Bitmap 'full size tank data
        Public BMP As Bitmap
        Public THUMBBMP As Bitmap
        Public MAXTRACKBMP As Bitmap

        Public ProgressLOGO As Bitmap
        Public AppBMP As Bitmap
        Public Background As System.Drawing.Image

        Public ShowProgress As Boolean

        Public ThreadExecuting As Boolean

        Public CurrPlate As Integer
        Public CurrRow As Integer

        Public HScroll As Scroll
        Public VScroll As Scroll
        Public PreviousHScrollBarValue As Integer
        Public PreviousVScrollBarValue As Integer
        Public HScrollPlate As Scroll
        Public VScrollPlate As Scroll
        Public PreviousHScrollBarValuePlate As Integer
        Public PreviousVScrollBarValuePlate As Integer


        Public Pic1Mouse As MouseEventArgs
        Public AnnularCenterOffset As Integer

        Public ZoomBoxMouse As MouseEventArgs

        Public cell As Cells
        Public VacMouse As MouseEventArgs
        Public VacRow As Integer
        Public VacPlate As Integer
        Public CurrentVacRow As Integer
        Public CurrectVacPlate As Integer
        Public ShowVacPlate As Boolean

        Public BarePlate As Bitmap
        Public VACBMP As Bitmap
        Public CurrentSide As Integer

        ''' <summary>
        ''' Shared like the scale bitmaps, so a single DataSet serves all code that reaches it
        ''' through CommonAttributes.
        ''' </summary>
        Public Shared DataSet As DataSet

        ''' <summary>
        ''' Array members such as SP, PolygonPoints, polyPoints, PrintableAnnulars and
        ''' PrevLayoutRect start as Nothing. Allocate them before indexing or reading Length.
        ''' </summary>
        Public SP As SelectedPlates()

        Public ExportAllDefectsToSingleCSVFile As Boolean

        Public InnerDTextBox As TextBox

        Public HorStart As Double
        Public HorEnd As Double
        Public VertStart As Double
        Public VertEnd As Double

        Public CurrentAnnular As Integer
        Public CurrRadius As Double
        Public CurrAngle As Double
        Public AnnMouseX As Integer
        Public AnnMouseY As Integer

        Public IsZoomFramePlate As Boolean
        Public FramePlateDrawn As Boolean
        Public Shared PLATEBMP As Bitmap
        Public Shared ReversableFrameBMP As Bitmap

        Public BlankBackground As System.Drawing.Image

        Public PrintGrid As Boolean

        Public LoRow As Integer
        Public HiRow As Integer
        Public LoPlate As Integer
        Public HiPlate As Integer

        Public CompanyLogo As System.Drawing.Image

        Public AllPlates As Boolean
        Public PrintCompleteTank As Boolean


        Public PrintLayout As Boolean
        Public PrintSymbols As Boolean
        Public PrintPlates As Boolean
        Public PrintStats As Boolean
        Public PrintTankIdentifyTopBottom As Boolean
        Public PrintPlateDefectList As Boolean
        Public PrintPlateAnnularList As Boolean

        Public PrintCover As Boolean
        Public PrintMaxTrack As Boolean
        Public PrintVacPlate As Boolean

        Public PrintPatchList As Boolean
        Public Ignore_Threshold As Boolean
        Public PrintNumberingSystem As Boolean
        Public PrintPageCount As Boolean
        Public PlateNumberingPrinting As Boolean



        Public HEIGHTMAP As Bitmap
        Public RightContextMenuFlag As Boolean
        Public SMALLTANKBMP As Bitmap
        Public SideLOGO As Bitmap
        Public MainLOGO As Bitmap

        Public DeleteDefect As Boolean
        Public EDITPLATEBMP As Bitmap
        Public EditMouse As MouseEventArgs
        Public EditMouseDefect As MouseEventArgs
        Public PRIcompBMP As Bitmap
        Public SECcompBMP As Bitmap

        Public ComparisonLoaded As Boolean

        Public PriCurrPlate As Integer
        Public PriCurrRow As Integer
        Public SecCurrPlate As Integer
        Public SecCurrRow As Integer

        Public PRIcompPlate As Bitmap
        Public SECcompPlate As Bitmap
        Public SinglePlateAvailable As Boolean ' show temp Patch Plate

        Public PreviousRect As RectangleF



        ''' <summary>
        ''' Every copy of CommonAttributes shares this Matrix object, so changing it through one
        ''' copy changes it for all.
        ''' </summary>
        Public PreviousTransform As Drawing2D.Matrix

        Public prevX As Integer
        Public PrevY As Integer
        Public ZoomAppru As Double

        Public PrevShape As Shape 'temp storage for undo line/ without end bits
        Public BMPWithoutShapes As Bitmap

        Public Drawline As Boolean 'for line function on copy of bmp
        Public PreviousLineRect As Rectangle


        ''' <summary>
        ''' VB names ignore case, so inside this structure the field font hides the Font type. The
        ''' type must therefore be written in full here.
        ''' </summary>
        Public font As System.Drawing.Font

        Public PrinterAvailable As Boolean

        Public DrawMouse As MouseEventArgs

        Public ImportPorgress As Integer
        Public PrevPercentModify As Integer
        Public PrevPercentModifyTop As Integer
        Public PrevPercentModifyBottom As Integer
        Public PrevPercentModifyBoth As Integer
        Public PercentModify As Integer
        Public PrevPercentModify_Annular As Integer
        Public PercentModify_Annular As Integer

        Public AnnularScale As Single
        Public AnnularIndexLock As Integer

        Public AnnularViewX As Single
        Public AnnularViewY As Single
        Public PrevAnnularViewX As Single
        Public PrevAnnularViewY As Single
        Public AnnDefectOrigin As Point

        Public VacMouseDown As Boolean
        Public PolygonPoints() As Point
        Public PrevPoint As Point
        Public NewPolygon As Boolean
        Public polyPoints() As Point 'for polygon points
        Public PolyLoss As Integer
        Public PolyMessage As DialogResult
        Public AnnularIndex As Integer
        Public SelectedPoly As Integer
        Public SingleDefect As Boolean
        Public PolyString As String
        Public PolySurface As SurfaceSetting.SurfaceDataSetting

        Public PrintUTProveUPList As Boolean

        Public AllAnnulars As Boolean
        Public PrintAnnulars As Boolean
        Public PrintPlateList As Boolean
        Public PrintPatchPlateList As Boolean 'allow partitions of annular lists
        Public PrintAnnularIndex As Integer
        Public PrintableAnnulars() As Integer

        Public AnnularNumber As Integer
        Public PrintPatchesOnTank As Boolean

        Public Const TRANSERROR As Integer = 250


        Public a3DWindowed As Boolean
        Public ShowPatches As Boolean
        Public ShowPatchNumbers As Boolean

        Public ManwayDiameter As Integer

        Public Success As Boolean

        Public LAYOUTBMP As Bitmap

        ''' <summary>
        ''' Both are 0, so adding them to a coordinate changes nothing. Const values are fixed at
        ''' compile time and cannot be set at run time.
        ''' </summary>
        Public Const XOffset As Single = 0
        Public Const YOffset As Single = 0

        Public LayoutRow As Integer
        Public LayoutPlate As Integer
        Public LayoutMouse As MouseEventArgs

        Public ReferenceLayoutX As Single
        Public ReferenceLayoutY As Single
        Public PrevLayoutRect() As Rectangle
        Public LayoutDiffX As Double
        Public LayoutDiffY As Double
        Public LayoutScale As Double
        Public LayoutScalePrevious As Double
        Public LayoutScrollOffsetX As Double
        Public LayoutScrollOffsetY As Double
        Public PreviousLayoutVScrollBarValue As Double
        Public PreviousLayoutHScrollBarValue As Double
        Public LayoutVScrollBarValue As Double
        Public LayoutHScrollBarValue As Double

        Public LayoutHScroll As Scroll
        Public LayoutVScroll As Scroll

        Public xtemp As Integer
        Public ytemp As Integer
        Public LayoutXMovment As Integer
        Public LayoutYMovment As Integer
        Public PatchXMovement As Integer
        Public PatchYMovement As Integer
        Public CursorDiffX As Integer
        Public CursorDiffY As Integer
        Public CursorDiffX_loop() As Integer
        Public CursorDiffY_loop() As Integer

        Public XAddition As Integer
        Public YAddition As Integer
        Public prevXOffset As Integer
        Public prevYOffset As Integer

        Public PreviousLayoutScrollOffsetX As Integer
        Public PreviousLayoutScrollOffsetY As Integer

        Public RowCount_PrintDefectList As Integer
        Public RowCount As Integer
        Public PlateCount As Integer
        Public TotalPlateCount As Integer
        Public TrackCount As Integer
        Public TotalNumberOfDefects_List As Integer
        Public PatchCount As Integer
        Public RunPatchListOnce As Boolean

        Public CurrLogo As Bitmap

        Public TotalNoOfPatches As Integer

        Public AnnularCount As Integer
        Public AnnularPatchCount As Integer
        Public PrintArrowIdentifier As Boolean

        Public PatchAngle As Integer
        Public AllowSymbolsModifier As Boolean

        Public PlateToFront As Boolean
        Public HideTransverse As Boolean
        Public HidePlateTracks As Boolean
        Public OverlayAllDefectsOnTracksPrint As Boolean
        Public OverlayAllDefectsOnTracksPlateView As Boolean
        Public AnnXOffsetTrackBarVal As Integer
        Public AnnYOffsetTrackBarVal As Integer
        Public NotCommentMessage As DrawPlate.CommentMessage
        Public MeasureUTProveUpCentre As Boolean
        Public MeasureDefectRectanglesCentre As Boolean
        Public CurrentDefectInformation As DataStruct.RectangleInformation

    End Structure

    ''' <summary>
    ''' A field of this type starts as Both, the 0 member, until it is assigned.
    ''' </summary>
    Public Enum SurfaceType
        Both
        Bottom
        Top
        IdentifyTopBottom
    End Enum
    ''' <summary>
    ''' A new CommonAttributes has CurrentUnits and PreviousUnits as NOTSET, the 0 member, until
    ''' units are chosen.
    ''' </summary>
    Public Enum Unit
        NOTSET
        Metric
        Imperial
        ImperialFeet
    End Enum
    ''' <summary>
    ''' An unassigned MachineUsed reads as VS2 because VS2 is the 0 member.
    ''' </summary>
    Public Enum MachineType
        VS2
        FM3D
    End Enum

    ''' <summary>
    ''' Scroll is a value type. Reading CommonAtt.HScroll into a variable copies it, so changes made
    ''' to the copy do not reach CommonAtt.
    ''' </summary>
    Public Structure Scroll
        Public Maximum As Integer
        Public Minimum As Integer
        Public Value As Integer
        Public Percentage As Double
    End Structure

    ''' <summary>
    ''' A new Cells has Track as Nothing while its integer fields are 0.
    ''' </summary>
    Public Structure Cells
        Public Row As Integer
        Public Plate As Integer
        Public Track As String
        Public MaxLoss As Integer
    End Structure

    Public Structure SelectedPlates
        Public Row As Integer
        Public Plate As Integer
    End Structure


    ''' <summary>
    ''' Down is the 0 member, so an unset MoveTrackDirection reads as Down.
    ''' </summary>
    Public Enum MoveTrackDirection
        Down
        Up
    End Enum


End Class
