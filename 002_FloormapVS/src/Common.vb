' Holds the program's shared state and the small types used across it. Common nests enums and
' structures for import kinds, resolutions, surfaces, units, machines, scroll bars and plate
' cells. It also nests CommonAttributes, whose constants and Shared fields carry settings,
' colours, bitmaps, mouse events, zoom, scroll and print options between forms and drawing code.
' Each CommonAttributes field is Shared, so there is a single copy: a value stored by one routine,
' such as ZoomFactor, is what every later reader gets until it is overwritten. Code that needs a
' different value only briefly must therefore save and restore it, as CompareTank does. None of
' the Shared fields has an initializer, so each starts at its type's default: 0, False, Nothing or
' the enum member numbered 0.
Imports Newtonsoft
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization
''' <summary>
''' CommonAtt.Member works even while CommonAtt is Nothing, because the compiler binds a Shared
''' member to its type and never uses the instance; CompareTank reaches these nested types and
''' CommonAtt without the Common prefix through Imports FloormapVS.Common.
''' </summary>
Public Class Common

    ''' <summary>
    ''' Every member of CommonAttributes is Shared, so CommonAtt.Member, CommonAttributes.Member and
    ''' the bare Member (through the project import) all read and write the one set of values.
    ''' </summary>
    Public Shared CommonAtt As CommonAttributes

    ''' <summary>
    ''' FileSorter reads a value below 3 as .fm2 (FloormapVS) data and 3 or more as FM3D data.
    ''' </summary>
    Public Enum ImportType
        ''' <summary>
        ''' With implicit numbering Plate is 0, Tank 1, FloormapVS 2, FM3D 3 and RecentInspection 4,
        ''' so RecentInspection also falls on the 3-or-more side; inserting or reordering members
        ''' moves values across that boundary.
        ''' </summary>
        Plate
        Tank
        FloormapVS
        FM3D
        RecentInspection
    End Enum

    Public Enum ImportResolution
        ''' <summary>
        ''' Numbered 0 to 3 in the order shown; an unassigned field of this type, such as
        ''' CurrentImportResolution, reads as is_5x6.
        ''' </summary>
        is_5x6
        is_10x10
        is_15x15
        is_20x20
    End Enum
    ''' <summary>
    ''' Serializable so BinaryFormatter, and with it DeepCloneHelper.DeepClone, accepts it; its only
    ''' field is an enum, which needs no extra attribute.
    ''' </summary>
    <Serializable()>
    Public Structure Settings
        Dim CurrentUnits As Unit
    End Structure
    ''' <summary>
    ''' Serializable, but BinaryFormatter writes only instance fields and every member here is
    ''' Shared or Const, so serializing or deep-cloning an instance carries none of these values;
    ''' original and copy read the same shared fields.
    ''' </summary>
    <Serializable()>
    Public Class CommonAttributes
        Public Shared AssemblyName As String
        Public Shared Database As String
        ''' <summary>
        ''' A Single cannot hold 6.3 exactly: widened to Double it is about 6.300000190734863, so
        ''' comparing either constant with the Double literal 6.3 gives False, while comparing it
        ''' with another Single 6.3 gives True.
        ''' </summary>
        Public Const VERSION_NUMBER As Single = 6.3
        Public Const VERSION_NUMBER_2000 As Single = 6.3
        Public Const Vendor As String = ""
        Public Const Title As String = "Milabex Inspection Mapping System"
        Public Const TitleSmall As String = "SIMS"
        ''' <summary>
        ''' Color is a value type, so each colour field here is Color.Empty, with alpha 0, until
        ''' something assigns it.
        ''' </summary>
        Public Shared Colour_BackColour As Color
        Public Shared Colour_ForeColourLight As Color
        Public Shared Colour_ForeColourDark As Color
        Public Shared Colour_ButtonColour As Color
        Public Shared Colour_SelectedButtonColour As Color
        Public Shared Colour_GroupBoxBackColour As Color
        Public Shared Colour_GroupBoxForeColour As Color

        Public Const Overlap_default As Integer = 10

        Public Shared ExportOptions As DefectListExportSettings

        Public Const RadiusDivisor As Integer = 100
        Public Const BatchSize As Integer = 64
        Public Const NumberOfBatches As Integer = 4
        ''' <summary>
        ''' Extension_FM3D_Top and ConvertedFileExtension hold the same text as two separate
        ''' constants; changing one leaves the other as it is.
        ''' </summary>
        Public Const Extension_FM3D_Top As String = ".FM3top"
        Public Const Extension_FM3D_Bot As String = ".FM3bot"
        ''' <summary>
        ''' The leading backslash lets it be appended straight to a folder path that has no trailing
        ''' separator, e.g. "C:\Data" &amp; ImporterDir gives "C:\Data\Floormap3DExporter";
        ''' Path.Combine treats it as rooted and would return it alone.
        ''' </summary>
        Public Const ImporterDir As String = "\Floormap3DExporter"
        Public Const ConvertedFileExtension As String = ".FM3top"
        Public Const TempFolder As String = "TEMP_EXPORT"
        Public Shared TempFileLocation_3D As String
        Public Shared TrackToMove_Index As Integer
        Public Shared MoveTrackDirection As MoveTrackDirection
        Public Shared CustomisePlateText As Boolean
        Public Shared CustomisePlate_Curent_Count As Integer
        Public Shared CustomisePlate_Curent_Row As Integer
        Public Shared CustomisePlate_Curent_Plate As Integer

        Public Shared DrawUTProveUps As Boolean

        Public Shared CurrentUnits As Unit
        Public Shared PreviousUnits As Unit
        Public Shared UnitTxt As String
        Public Shared dp As Integer
        Public Const dp_inch As Integer = 3
        Public Const dp_mm As Integer = 0

        Public Shared LabelText_PlateView As String
        Public Shared LabelText_PlateView_NotMessage As String
        Public Shared LabelText_EditPlateView As String
        Public Shared MeasurePatchPlateCentre As Boolean

        Public Shared NotForeColor As Color
        Public Shared NotBackColor As Color
        Public Shared NotCOMMENTForeColor As Color
        Public Shared NotCOMMENTBackColor As Color
        ''' <summary>
        ''' The separator is seven characters, spaces on both sides included; String.Split must be
        ''' given the whole string, since splitting on the five inner characters leaves a space on
        ''' each piece.
        ''' </summary>
        Public Const SplitString As String = " -*=*- "
        Public Const DefaultZoomValue As Integer = 6
        Public Shared SnapTo_top As Boolean
        Public Shared SnapTo_left As Boolean
        Public Shared Snap_top_sides As Boolean
        Public Shared Snap_left_sides As Boolean
        Public Shared Snap As Boolean
        Public Shared DefectsInFillGraphicsData As Boolean
        Public Shared mm_of_defect_to_remove As Integer
        Public Shared mm_of_defect_to_remove_count As Integer
        Public Shared fifteen_mm_of_defect_to_remove_count As Integer
        Public Shared Select_Plate_Move_Method As Integer
        Public Shared LayoutRow_SnapTo As Integer
        Public Shared LayoutPlate_SnapTo As Integer
        Public Shared no_defects_in_plate_temp As Integer

        ''' <summary>
        ''' Under the default Option Compare Binary, = matches this marker only exactly, dashes and
        ''' letter case included.
        ''' </summary>
        Public Const NotAvailableString As String = "-=-NOT_AVAILABLE_PLATE-=-"
        Public Const DefaultWidth As Integer = 1000

        Public Shared importThreshold As Integer

        Public Const Temp_DIR As String = "Temp_SIMS"
        Public Const Pictures_filename As String = "Pictures.dat"

        Public Const PlateLockPercentage As Single = 0.005
        Public Shared DrawPatchesOnTanks As Boolean
        Public Const DefectDraw_Offset_Correction As Double = 7.5
        Public Shared Show_Picture_references As Boolean
        Public Shared Annular_type As Integer
        Public Shared annular_ring_number As Integer

        Public Shared OverrideImport_Flag As Boolean
        Public Shared OverrideImport_DirectoryString As String

        ''' <summary>
        ''' Log starts as Nothing; &amp; treats Nothing as an empty string, so appending works from
        ''' the start, but calling a String member such as Length on it before the first assignment
        ''' throws.
        ''' </summary>
        Public Shared Log As String
        Public Shared EditPlateScale As Double
        Public Shared EditOffsetX As Integer
        Public Shared EditOffsety As Integer

        Public Shared FilterOn As Boolean
        Public Const FilterThreshold As Integer = 4
        Public Const AveragingRatio As Single = 1.15
        Public Shared ToInches As Boolean
        Public Shared Trackfill As Boolean
        Public Shared NorthAngle As Integer
        Public Shared ShowNorth As Boolean
        Public Shared PrintPreview As Boolean
        Public Shared NoLogo As Boolean
        Public Shared AboutSplash As Boolean
        Public Shared InitSuccessful As Boolean
        Public Shared TimerExit As Boolean
        Public Shared LoadFlag As Boolean

        Public Shared CompMouseX As Integer
        Public Shared CompMouseY As Integer

        Public Shared CompPlateOffsetX As Integer
        Public Shared CompPlateOffsetY As Integer

        Public Shared CompMaxDefecs As Boolean

        Public Shared CommonFont As System.Drawing.Font

        Public Shared NumberOfChannelsToConsume As Integer
        ''' <summary>
        ''' DefectWidthinMM is an Integer while DefectWidthinMM_3D_Physical and DefectWidthinMM_VS2i
        ''' are Double: assigning 4.6875 to it rounds to 5 and 15 stays 15, whereas the Double
        ''' DefectWidthinMM_3D keeps 4.6875.
        ''' </summary>
        Public Shared DefectWidthinMM As Integer
        Public Shared SideOffset As Integer
        ''' <summary>
        ''' TrackWidth_3D, a constant of 300, and TrackWidth3D, a Shared variable that is 0 until
        ''' assigned, differ only by the underscore.
        ''' </summary>
        Public Const TrackWidth As Integer = 250
        Public Const TrackWidth_3D As Integer = 300
        Public Shared TrackWidth_Draw As Integer
        Public Const SideOffset_3D As Integer = 10
        Public Const SideOffset_VS2i As Integer = 25
        Public Const DefectWidthinMM_3D_Physical As Double = 4.6875
        Public Const DefectWidthinMM_VS2i As Double = 15
        Public Shared DefectWidthinMM_3D As Double
        Public Shared TrackWidth3D As Integer
        Public Shared CaptureInterval_3D As Integer
        Public Shared CurrentImportResolution As ImportResolution
        Public Shared DefectLengthinMM_3D As Single
        Public Shared defect_offset_3D As Double
        Public Shared DefaultStartOffset_3D As Integer
        Public Shared NotJumpTrigger_3D As Integer
        Public Shared NumberOfChannels_3D As Integer
        Public Shared ChannelStart_3D As Integer
        Public Shared ChannelEnd_3D As Integer
        Public Shared NumberOfReadingsPerDefectBlock_3D As Integer

        ''' <summary>
        ''' 0 until assigned; dividing a Single by 0 gives Infinity or NaN instead of raising an
        ''' error, so a result computed before it is set is not a finite number.
        ''' </summary>
        Public Shared DataDivisor_3D As Single
        Public Shared CurrentSurface_3D As SurfaceType


        Public Shared PrintoutSurfaceText As String
        Public Shared PrintTankIdentifyTopBottomInformation As Boolean
        Public Shared PrintPlateTopAndBottom As Boolean
        Public Shared PrintPlateTop As Boolean
        Public Shared PrintPlateBottom As Boolean
        Public Shared PrintTankopAndBottom As Boolean
        Public Shared PrintTankTop As Boolean
        Public Shared PrintTankBottom As Boolean

        ''' <summary>
        ''' Starts at MachineType 0, that is VS2 and each name aliased to it, until assigned.
        ''' </summary>
        Public Shared MachineUsed As MachineType
        Public Const DeviceFM2000 As String = "Floormap 2000"
        Public Const DeviceFMVS As String = "FloormapVS"

        Public Shared defect_offset As Double

        Public Shared DefectSelectionPoint_StartMM As Point
        Public Shared DefectSelectionPoint_EndMM As Point
        Public Shared DefectSelectionPoint_StartForDrawing As Point
        Public Shared DefectSelectionPoint_EndForDrawing As Point
        Public Shared DefectSelectionPoint_InitialForDrawing As Point

        ''' <summary>
        ''' Rectangle is a value type: assigning DefectSelectionRect to DefectSelectionRect_Prev
        ''' copies it, so later changes to one never show in the other; both start as
        ''' Rectangle.Empty.
        ''' </summary>
        Public Shared DefectSelectionRect As Rectangle
        Public Shared DefectSelectionRect_Prev As Rectangle

        ''' <summary>
        ''' CompareTank.LoadSecTank and Refresh set ScrollOffsetX and ScrollOffsetY to 0 and
        ''' ZoomFactor to CompareTank's CompareScale for the comparison drawing, then put the saved
        ''' values back; LoadSecTank also does so in its Catch block.
        ''' </summary>
        Public Shared ScrollOffsetX As Double
        Public Shared ScrollOffsetY As Double
        Public Shared ScrollOffsetX_Tank_temp As Double
        Public Shared ScrollOffsetY_Tank_temp As Double
        Public Shared prev_tabcontrol1_selected_index As Double
        Public Shared DeleteAreaOfDefects As Boolean
        Public Shared SurfaceOrigin_AreaOfDefects As Boolean
        Public Shared SurfaceOrigin_WindowType As EditSurface.DefectChange_WindowOption
        Public Shared graphics_Toggle As Integer
        Public Shared SurfaceOriginApplyVal As SurfaceSetting.SurfaceDataSetting

        Public Shared CentreRow As Integer
        Public Shared MaxPlatesInLongestRow As Integer
        Public Shared TotalMaxLength As Double
        Public Shared TotalMaxLengthToUse As Double
        Public Shared ScaledTotalMaxLength As Double
        ''' <summary>
        ''' CompareTank.LoadSecTank and Refresh set this to True and do not put back the earlier
        ''' value.
        ''' </summary>
        Public Shared DefectCheck As Boolean

        Public Shared DefectLength As Double
        Public Shared DefectWidth As Double

        Public Shared Scale As Double
        Public Shared ZoomFactor As Double
        Public Shared ZoomFactor_Tank_Temp As Double

        Public Const DefectPercentage As Integer = 20

        Public Const RefHatchStyle As System.Drawing.Drawing2D.HatchStyle = System.Drawing.Drawing2D.HatchStyle.DarkUpwardDiagonal
        Public Shared RefColour As Color
        Public Shared TrackColour As Color
        Public Shared TrackColourTransparent As Color
        Public Shared PlateColour As Color
        Public Shared CoordinateText As Color
        Public Shared MinLossThreshold As Integer
        Public Shared MaxLossThreshold As Integer

        Public Shared XAnnularOffset As Double
        Public Shared YAnnularOffset As Double

        Public Shared InnerDiameter As Double
        Public Shared BloatedDefectSize As Integer
        Public Shared ShowBloatedDefects As Boolean
        Public Shared ShowMaxTrack As Boolean
        Public Shared ShowMaxTrackPrint As Boolean
        Public Shared DrawTracksCheckBox As Boolean
        Public Shared DrawTankPlateReference As Boolean
        Public Shared RowPlateText As Boolean
        Public Shared ShowReference As Boolean
        Public Shared AppruancesCheck As Boolean
        Public Shared TextCheck As Boolean

        ''' <summary>
        ''' These Shared members exist once for the whole program.
        ''' </summary>
        Public Shared HorScaleBMP As Bitmap
        Public Shared HScaleIsDrawn As Boolean
        Public Shared PrevHScalePos As Integer
        Public Shared VertScaleBMP As Bitmap
        Public Shared VScaleIsDrawn As Boolean
        Public Shared PrevVScalePos As Integer
        Public Shared DrawAnnularPlate As Boolean

        Public Shared NewHScroll As Integer
        Public Shared NewVScroll As Integer

        ''' <summary>
        ''' MouseEventArgs fields are Nothing until an event is stored; Pic3Mouse_previous is a
        ''' separate reference, so keeping the previous event means copying Pic3Mouse into it before
        ''' Pic3Mouse is overwritten.
        ''' </summary>
        Public Shared Pic3Mouse As MouseEventArgs
        Public Shared Pic3Mouse_previous As MouseEventArgs

        Public Shared PlateMouseX As Integer
        Public Shared PlateMouseY As Integer

        Public Shared DrawCompare As Boolean 'to signify the display of 2 tanks side by side

        Public Shared ShowTankDatum As Boolean

        ''' <summary>
        ''' Assigning a new Bitmap, Image or Font to one of these Shared fields does not dispose the
        ''' object it replaces; that object stays in memory until nothing refers to it and it is
        ''' collected.
        ''' </summary>
        Public Shared WithoutAnnularsBMP As Bitmap
        Public Shared FSBMP As Bitmap 'full size tank data
        Public Shared BMP As Bitmap
        Public Shared THUMBBMP As Bitmap
        Public Shared MAXTRACKBMP As Bitmap

        Public Shared ProgressLOGO As Bitmap
        Public Shared AppBMP As Bitmap
        Public Shared Background As System.Drawing.Image

        Public Shared ShowProgress As Boolean

        Public Shared ThreadExecuting As Boolean

        Public Shared CurrPlate As Integer
        Public Shared CurrRow As Integer

        ''' <summary>
        ''' Scroll is a structure, so reading one of these fields into a local gives a copy; changes
        ''' to the copy take effect only once it is assigned back to the Shared field.
        ''' </summary>
        Public Shared HScroll As Scroll
        Public Shared VScroll As Scroll
        Public Shared PreviousHScrollBarValue As Integer
        Public Shared PreviousVScrollBarValue As Integer
        Public Shared HScrollPlate As Scroll
        Public Shared VScrollPlate As Scroll
        Public Shared PreviousHScrollBarValuePlate As Integer
        Public Shared PreviousVScrollBarValuePlate As Integer


        Public Shared Pic1Mouse As MouseEventArgs
        Public Shared AnnularCenterOffset As Integer

        Public Shared ZoomBoxMouse As MouseEventArgs

        Public Shared cell As Cells
        Public Shared VacMouse As MouseEventArgs
        Public Shared VacRow As Integer
        Public Shared VacPlate As Integer
        Public Shared CurrentVacRow As Integer
        Public Shared CurrectVacPlate As Integer
        Public Shared ShowVacPlate As Boolean

        Public Shared BarePlate As Bitmap
        Public Shared VACBMP As Bitmap
        Public Shared CurrentSide As Integer

        Public Shared DataSet As DataSet

        Public Shared SP As SelectedPlates()

        Public Shared ExportAllDefectsToSingleCSVFile As Boolean

        Public Shared InnerDTextBox As TextBox

        Public Shared HorStart As Double
        Public Shared HorEnd As Double
        Public Shared VertStart As Double
        Public Shared VertEnd As Double

        Public Shared CurrentAnnular As Integer
        Public Shared CurrRadius As Double
        Public Shared CurrAngle As Double
        Public Shared AnnMouseX As Integer
        Public Shared AnnMouseY As Integer

        Public Shared IsZoomFramePlate As Boolean
        Public Shared FramePlateDrawn As Boolean
        Public Shared PLATEBMP As Bitmap
        Public Shared ReversableFrameBMP As Bitmap

        Public Shared BlankBackground As System.Drawing.Image

        Public Shared PrintGrid As Boolean

        Public Shared LoRow As Integer
        Public Shared HiRow As Integer
        Public Shared LoPlate As Integer
        Public Shared HiPlate As Integer

        Public Shared CompanyLogo As System.Drawing.Image

        Public Shared AllPlates As Boolean
        Public Shared PrintCompleteTank As Boolean


        Public Shared PrintLayout As Boolean
        Public Shared PrintSymbols As Boolean
        Public Shared PrintPlates As Boolean
        Public Shared PrintStats As Boolean
        Public Shared PrintTankIdentifyTopBottom As Boolean
        Public Shared PrintPlateDefectList As Boolean
        Public Shared PrintPlateAnnularList As Boolean

        Public Shared PrintCover As Boolean
        Public Shared PrintMaxTrack As Boolean
        Public Shared PrintVacPlate As Boolean

        Public Shared PrintPatchList As Boolean
        Public Shared Ignore_Threshold As Boolean
        Public Shared PrintNumberingSystem As Boolean
        Public Shared PrintPageCount As Boolean
        Public Shared PlateNumberingPrinting As Boolean



        Public Shared HEIGHTMAP As Bitmap
        Public Shared RightContextMenuFlag As Boolean
        Public Shared SMALLTANKBMP As Bitmap
        Public Shared SideLOGO As Bitmap
        Public Shared MainLOGO As Bitmap

        Public Shared DeleteDefect As Boolean
        Public Shared EDITPLATEBMP As Bitmap
        Public Shared EditMouse As MouseEventArgs
        Public Shared EditMouseDefect As MouseEventArgs
        ''' <summary>
        ''' CompareTank uses both: LoadSecTank shows PRIcompBMP in PictureBox14, and DrawThumbnails
        ''' and DrawTransparent draw from both and raise an exception if either is Nothing.
        ''' </summary>
        Public Shared PRIcompBMP As Bitmap
        Public Shared SECcompBMP As Bitmap

        ''' <summary>
        ''' Set True by CompareTank.LoadSecTank only when the second tank loads; while it is False,
        ''' CompareTank.Refresh draws nothing and only resets the cursor.
        ''' </summary>
        Public Shared ComparisonLoaded As Boolean

        Public Shared PriCurrPlate As Integer
        Public Shared PriCurrRow As Integer
        Public Shared SecCurrPlate As Integer
        Public Shared SecCurrRow As Integer

        Public Shared PRIcompPlate As Bitmap
        Public Shared SECcompPlate As Bitmap
        Public Shared SinglePlateAvailable As Boolean ' show temp Patch Plate

        Public Shared PreviousRect As RectangleF



        ''' <summary>
        ''' One Matrix object for the whole program.
        ''' </summary>
        Public Shared PreviousTransform As Drawing2D.Matrix

        Public Shared prevX As Integer
        Public Shared PrevY As Integer
        Public Shared ZoomAppru As Double

        Public Shared PrevShape As Shape 'temp storage for undo line/ without end bits
        Public Shared BMPWithoutShapes As Bitmap

        Public Shared Drawline As Boolean 'for line function on copy of bmp
        Public Shared PreviousLineRect As Rectangle


        Public Shared font As System.Drawing.Font

        Public Shared PrinterAvailable As Boolean

        Public Shared DrawMouse As MouseEventArgs

        Public Shared ImportPorgress As Integer
        Public Shared PrevPercentModify As Integer
        Public Shared PrevPercentModifyTop As Integer
        Public Shared PrevPercentModifyBottom As Integer
        Public Shared PrevPercentModifyBoth As Integer
        Public Shared PercentModify As Integer
        Public Shared PrevPercentModify_Annular As Integer
        Public Shared PercentModify_Annular As Integer

        Public Shared AnnularScale As Single
        Public Shared AnnularIndexLock As Integer

        Public Shared AnnularViewX As Single
        Public Shared AnnularViewY As Single
        Public Shared PrevAnnularViewX As Single
        Public Shared PrevAnnularViewY As Single
        Public Shared AnnDefectOrigin As Point

        Public Shared VacMouseDown As Boolean
        ''' <summary>
        ''' PolygonPoints and polyPoints are two separate arrays; each, like PrintableAnnulars,
        ''' PrevLayoutRect and the CursorDiff arrays below, is Nothing until allocated, so reading
        ''' Length or an element before a ReDim or assignment throws.
        ''' </summary>
        Public Shared PolygonPoints() As Point
        Public Shared PrevPoint As Point
        Public Shared NewPolygon As Boolean
        Public Shared polyPoints() As Point 'for polygon points
        Public Shared PolyLoss As Integer
        ''' <summary>
        ''' Starts at DialogResult.None, the value 0, until a dialog result is stored.
        ''' </summary>
        Public Shared PolyMessage As DialogResult
        Public Shared AnnularIndex As Integer
        Public Shared SelectedPoly As Integer
        Public Shared SingleDefect As Boolean
        Public Shared PolyString As String
        Public Shared PolySurface As SurfaceSetting.SurfaceDataSetting

        Public Shared PrintUTProveUPList As Boolean

        Public Shared AllAnnulars As Boolean
        Public Shared PrintAnnulars As Boolean
        Public Shared PrintPlateList As Boolean
        Public Shared PrintPatchPlateList As Boolean 'allow partitions of annular lists
        Public Shared PrintAnnularIndex As Integer
        Public Shared PrintableAnnulars() As Integer

        Public Shared AnnularNumber As Integer
        Public Shared PrintPatchesOnTank As Boolean

        Public Const TRANSERROR As Integer = 250


        Public Shared a3DWindowed As Boolean
        Public Shared ShowPatches As Boolean
        Public Shared ShowPatchNumbers As Boolean

        Public Shared ManwayDiameter As Integer

        Public Shared Success As Boolean

        Public Shared LAYOUTBMP As Bitmap

        Public Const XOffset As Single = 0
        Public Const YOffset As Single = 0

        Public Shared LayoutRow As Integer
        Public Shared LayoutPlate As Integer
        Public Shared LayoutMouse As MouseEventArgs

        Public Shared ReferenceLayoutX As Single
        Public Shared ReferenceLayoutY As Single
        Public Shared PrevLayoutRect() As Rectangle
        Public Shared LayoutDiffX As Double
        Public Shared LayoutDiffY As Double
        Public Shared LayoutScale As Double
        Public Shared LayoutScalePrevious As Double
        Public Shared LayoutScrollOffsetX As Double
        Public Shared LayoutScrollOffsetY As Double
        Public Shared PreviousLayoutVScrollBarValue As Double
        Public Shared PreviousLayoutHScrollBarValue As Double
        Public Shared LayoutVScrollBarValue As Double
        Public Shared LayoutHScrollBarValue As Double

        Public Shared LayoutHScroll As Scroll
        Public Shared LayoutVScroll As Scroll

        Public Shared xtemp As Integer
        Public Shared ytemp As Integer
        Public Shared LayoutXMovment As Integer
        Public Shared LayoutYMovment As Integer
        Public Shared PatchXMovement As Integer
        Public Shared PatchYMovement As Integer
        Public Shared CursorDiffX As Integer
        Public Shared CursorDiffY As Integer
        Public Shared CursorDiffX_loop() As Integer
        Public Shared CursorDiffY_loop() As Integer

        Public Shared XAddition As Integer
        Public Shared YAddition As Integer
        Public Shared prevXOffset As Integer
        Public Shared prevYOffset As Integer

        Public Shared PreviousLayoutScrollOffsetX As Integer
        Public Shared PreviousLayoutScrollOffsetY As Integer

        Public Shared RowCount_PrintDefectList As Integer
        Public Shared RowCount As Integer
        Public Shared PlateCount As Integer
        Public Shared TotalPlateCount As Integer
        Public Shared TrackCount As Integer
        Public Shared TotalNumberOfDefects_List As Integer
        Public Shared PatchCount As Integer
        Public Shared RunPatchListOnce As Boolean

        Public Shared CurrLogo As Bitmap

        Public Shared TotalNoOfPatches As Integer

        Public Shared AnnularCount As Integer
        Public Shared AnnularPatchCount As Integer
        Public Shared PrintArrowIdentifier As Boolean

        Public Shared PatchAngle As Integer
        Public Shared AllowSymbolsModifier As Boolean

        Public Shared PlateToFront As Boolean
        Public Shared HideTransverse As Boolean
        Public Shared HidePlateTracks As Boolean
        Public Shared OverlayAllDefectsOnTracksPrint As Boolean
        Public Shared OverlayAllDefectsOnTracksPlateView As Boolean
        Public Shared AnnXOffsetTrackBarVal As Integer
        Public Shared AnnYOffsetTrackBarVal As Integer
        Public Shared NotCommentMessage As DrawPlate.CommentMessage
        Public Shared MeasureUTProveUpCentre As Boolean
        Public Shared MeasureDefectRectanglesCentre As Boolean
        Public Shared CurrentDefectInformation As DataStruct.RectangleInformation

    End Class

    ''' <summary>
    ''' Both is 0, so a SurfaceType field not yet assigned, such as CurrentSurface_3D, reads as
    ''' Both.
    ''' </summary>
    Public Enum SurfaceType
        Both
        Bottom
        Top
        IdentifyTopBottom
    End Enum
    Public Enum Unit
        ''' <summary>
        ''' NOTSET is 0, so CurrentUnits, PreviousUnits and the CurrentUnits field of a new Settings
        ''' value read as NOTSET until a unit is chosen.
        ''' </summary>
        NOTSET
        Metric
        Imperial
        ImperialFeet
    End Enum
    ''' <summary>
    ''' VS2 is 0 and FM3D 1; since six names share 0, ToString on machine 0 can return any of them,
    ''' and in a Select Case the first Case naming any of the six takes all of them.
    ''' </summary>
    Public Enum MachineType
        VS2
        FM3D
        ' Names the drawing and import code gives machine 0: each branch taken for them matches the
        ' one other files take for MachineUsed = 0.
        NS_7 = VS2
        CorrosionTRAK = VS2
        VS1 = VS2
        SPS = VS2
        FM4T = VS2
    End Enum

    ''' <summary>
    ''' All four fields start at 0; the structure has no code, so Percentage is not worked out from
    ''' Minimum, Maximum and Value unless a caller sets it.
    ''' </summary>
    Public Structure Scroll
        Public Maximum As Integer
        Public Minimum As Integer
        Public Value As Integer
        Public Percentage As Double
    End Structure

    ''' <summary>
    ''' In a new Cells value Row, Plate and MaxLoss are 0 and Track is Nothing.
    ''' </summary>
    Public Structure Cells
        Public Row As Integer
        Public Plate As Integer
        Public Track As String
        Public MaxLoss As Integer
    End Structure

    ''' <summary>
    ''' The = operator is not defined for this structure, so two values are compared field by field
    ''' or with Equals.
    ''' </summary>
    Public Structure SelectedPlates
        Public Row As Integer
        Public Plate As Integer
    End Structure


    ''' <summary>
    ''' Down is 0 and Up is 1, so the MoveTrackDirection field starts as Down until assigned.
    ''' </summary>
    Public Enum MoveTrackDirection
        Down
        Up
    End Enum


End Class
