' Renders tank floor map images with GDI+. It draws a rotated compass dial, datum axis arrows, and
' three export routines that layer plate, track, transverse, defect, annular, patch and UT
' drawings into bitmaps the size of a control. Each export saves the shared scroll offsets and
' sets them to zero so the whole layout starts at the bitmap origin. The full-drawing and
' max-track paths then restore the offsets. The annular layer is always drawn into its own white
' bitmap and laid over the main image only when the annular ring has at least three plates. Two
' helpers turn a plate's datum code into either a corner point of its drawn rectangle or a sign
' pair.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Math
Imports Common
Imports Newtonsoft.Json


Partial Public Class DrawGraphicData
    Implements IDisposable


    ''' <summary>
    ''' The Win32 high-resolution counter and its frequency are written into the ByRef Long. A
    ''' nonzero result means success.
    ''' </summary>
    Public Declare Function QueryPerformanceCounter Lib "Kernel32" (ByRef X As Long) As Short
    Public Declare Function QueryPerformanceFrequency Lib "Kernel32" (ByRef X As Long) As Short

    ''' <summary>
    ''' A pen width of 0 makes GDI+ draw one-pixel lines whatever transform scale is active.
    ''' </summary>
    Private TrackPen As New Pen(Color.Black, 0)
    Private NotPen As New Pen(Color.Black, 0)

    ''' <summary>
    ''' These brush colours, and those of TB, TBT and b below, are read once when the instance is
    ''' built. Later changes to the colour settings do not reach existing brushes.
    ''' </summary>
    Private NotBrush As New HatchBrush(HatchStyle.DiagonalCross, NotForeColor, NotBackColor)
    Private PerformanceString As String

    Private Ctr1 As Long, Ctr2 As Long
    Private Freq As Long, Acc As Integer
    Private I As Integer
    Private TB As New SolidBrush(TrackColour)
    Private TBT As New SolidBrush(TrackColourTransparent)

    Private b As New SolidBrush(PlateColour)
    ''' <summary>
    ''' Alpha 128 of 255 gives roughly half-transparent plate colour.
    ''' </summary>
    Private ba As New SolidBrush(Color.FromArgb(128, PlateColour))


    Private b_CustomText As New SolidBrush(Color.Blue)
    Private bExist_CustomText As New HatchBrush(HatchStyle.DiagonalCross, Color.Blue, Color.Wheat)
    Private bExist As New HatchBrush(HatchStyle.DiagonalCross, Color.Salmon, Color.Wheat)

    Private bComp As New SolidBrush(Color.FromArgb(225, 225, 225))

    Private CTB As New SolidBrush(CoordinateText)
    Private CTBS As New SolidBrush(Color.Black)
    Private TF As New Font("Arial", 10, FontStyle.Bold)
    Private DrawingLock As Object = New Object()

    Private Canvas As Bitmap
    Private BackBuffer As Bitmap
    Private App As Bitmap
    Private windowSize_Width As Integer
    Private windowSize_Height As Integer

    Private gr As Graphics = Nothing
    Private PriG As Graphics = Nothing

    Private grApp As Graphics = Nothing

    Private bmp_DrawMovePath As Bitmap
    Private windowSize_Width_DrawMovePath As Integer
    Private windowSize_Height_DrawMovePath As Integer
    Private gp_DrawMovePath As New System.Drawing.Drawing2D.GraphicsPath()
    Private g_DrawMovePath As System.Drawing.Graphics
    Private penMove As Pen = New Pen(Color.Red)
    Private Pen_CrossHair As Pen = New Pen(Color.Blue, 3)
    Private PrintLargeRefs As Boolean

    Private bru As New SolidBrush(Color.Red)



    Private IdentifyColourForTopBottoma As Integer
    Private ColourClassDefects As New ColourClass
    Private GD_Defects As New GraphicsData
    Private CC_Defects As New ColourClass

    Private BMP_ZoomBox As Bitmap
    Private ZoomBox_windowSize_Width As Integer
    Private ZoomBox_windowSize_Height As Integer


    ''' <summary>
    ''' Draws a compass dial with centre at (ctrl.Width - 70, 60) by building every shape around the
    ''' origin and then translating and rotating the Graphics. For example, a control 800 wide puts
    ''' the centre at (730, 60). The method does nothing when ShowNorth is off, and any exception is
    ''' swallowed.
    ''' </summary>
    Public Sub DrawNorth(ByVal g As Graphics, ByVal ctrl As Control)

        Dim DrawPoint As New PointF
        Dim SideBorder As Integer
        Dim fontsize As Integer
        Dim r As Integer
        Dim dialRotation As Integer

        Dim FontSizeNorth As Integer = 10
        If Not ShowNorth Then Exit Sub

        Dim TD As TankData
        Try
            TD = New TankData

            '
            ' r = The radius of the compass.

            SideBorder = 20
            ' The dial face, cross, arrow and letters are rotated by NorthAngle minus 180 degrees.
            ' For example, NorthAngle 90 gives -90.
            dialRotation = NorthAngle - 180
            Dim rect2 As Rectangle = New Rectangle(0, 0, 0, 0)

            Dim rect1 As New Rectangle

            rect1.X = ctrl.Width - 50 - SideBorder
            rect1.Y = 60
            rect1.Width = 100
            rect1.Height = 100
            rect2.Width = 100
            rect2.Height = 100
            ' Centring at the origin makes RotateTransform pivot about the dial centre. A width of
            ' 100 gives X = -50 and Y = -50.
            rect2.X = (rect2.Width / 2) * -1
            rect2.Y = (rect2.Height / 2) * -1

            Dim rect2Inner As Rectangle

            ' The inner ring is 80% of the outer one: X and Y = -40, size 80x80.
            rect2Inner.X = (rect2.Width * 0.8F / 2) * -1
            rect2Inner.Y = (rect2.Height * 0.8F / 2) * -1
            rect2Inner.Width = 80
            rect2Inner.Height = 80


            Dim gpTankBoundary As New GraphicsPath
            gpTankBoundary.AddEllipse(rect2Inner)


            Dim gpVerticalLine As New GraphicsPath
            ' The vertical cross line runs from y = 28 (-40 + 80 - 10 - 2) to y = -28 (-40 + 10 +
            ' 2). This leaves room for the N and S letters at its ends.
            gpVerticalLine.AddLine(0, rect2Inner.Y + rect2Inner.Height - FontSizeNorth - 2, 0, rect2Inner.Y + FontSizeNorth + 2)

            Dim gpHorizontalLine As New GraphicsPath()
            gpHorizontalLine.AddLine(rect2Inner.X + FontSizeNorth + 2, 0, rect2Inner.X + rect2Inner.Width - FontSizeNorth - 2, 0)


            Dim gpInnerEllipse As New GraphicsPath
            gpInnerEllipse.AddEllipse(rect2Inner)

            Dim gpVertical_IndicatorLine As New GraphicsPath()
            ' The red arrow runs from the centre up to y = -28, so after rotation it points at the
            ' N letter.
            gpVertical_IndicatorLine.AddLine(0, 0, 0, rect2Inner.Y + FontSizeNorth + 2)
            Dim sf As New System.Drawing.StringFormat()


            Dim gpNorth_Inner As New GraphicsPath()
            Dim Direction_PointNorth As New PointF
            ' N sits at (-5, -38): centred horizontally by half the font size and 2 px inside the
            ' ring top.
            Direction_PointNorth.X = (FontSizeNorth / 2) * -1
            Direction_PointNorth.Y = rect2Inner.Y + 2
            gpNorth_Inner.AddString("N", FontFamily.GenericSansSerif, FontStyle.Regular, FontSizeNorth, Direction_PointNorth, StringFormat.GenericDefault)

            Dim gpSouth_Inner As New GraphicsPath()
            Dim Direction_PointSouth As New PointF
            Direction_PointSouth.X = (FontSizeNorth / 2) * -1
            Direction_PointSouth.Y = rect2Inner.Y + rect2Inner.Height - FontSizeNorth - 2
            gpSouth_Inner.AddString("S", FontFamily.GenericSansSerif, FontStyle.Regular, FontSizeNorth, Direction_PointSouth, StringFormat.GenericDefault)


            Dim gpEast_Inner As New GraphicsPath()
            Dim Direction_PointEast As New PointF
            Direction_PointEast.X = rect2Inner.X + rect2Inner.Width - FontSizeNorth - 1
            Direction_PointEast.Y = (FontSizeNorth / 2) * -1
            gpEast_Inner.AddString("E", FontFamily.GenericSansSerif, FontStyle.Regular, FontSizeNorth, Direction_PointEast, StringFormat.GenericDefault)

            Dim gpWest_Inner As New GraphicsPath()
            Dim Direction_PointWest As New PointF
            Direction_PointWest.X = rect2Inner.X
            Direction_PointWest.Y = (FontSizeNorth / 2) * -1 - 1
            gpWest_Inner.AddString("W", FontFamily.GenericSansSerif, FontStyle.Regular, FontSizeNorth, Direction_PointWest, StringFormat.GenericDefault)

            Dim gpIndicator_Line As New GraphicsPath()
            Dim ptStart As New PointF
            ptStart.X = 0
            ptStart.Y = (rect2Inner.Height / 2) * -1

            ' DrawPoint is still (0,0), so this is a line from the ring top (0,-40) down to the
            ' centre. It is later drawn without rotation, so it always marks screen-up.
            gpIndicator_Line.AddLine(ptStart, DrawPoint)

            ' Translate first, then rotate, so the gradient fill below turns with the dial.
            g.TranslateTransform(rect1.X, rect1.Y) ' Place at Center
            g.RotateTransform(dialRotation)
            g.SmoothingMode = SmoothingMode.HighSpeed


            Dim rectNorthDial As New Rectangle
            rectNorthDial.X = rect1.X
            rectNorthDial.Y = rect1.Y
            rectNorthDial.Width = 100
            rectNorthDial.Height = 100

            Dim pt_PlateStart As New PointF

            pt_PlateStart = Direction_PointNorth
            Dim pt_PlateEnd As New PointF
            pt_PlateStart.Y = pt_PlateStart.Y - 3
            pt_PlateEnd = Direction_PointSouth
            ' The gradient runs from (-5,-41) to (-5,58). That is, from just above N (-38 - 3) to
            ' 30 px past the S position (28 + 10 + 20). TileFlipXY mirrors it beyond those ends.
            pt_PlateEnd.Y = pt_PlateEnd.Y + (FontSizeNorth + 20)


            Dim LGB As New Drawing2D.LinearGradientBrush(pt_PlateStart, pt_PlateEnd, Color.Silver, Color.MediumPurple)
            LGB.WrapMode = WrapMode.TileFlipXY
            g.FillPath(LGB, gpInnerEllipse)

            ' The transform is reset and only translated here, so the dotted screen-up indicator
            ' and blue ring are drawn unrotated. Rotation is reapplied before the cross, arrow and
            ' letters.
            g.ResetTransform()

            g.TranslateTransform(rect1.X, rect1.Y) ' Place at Center


            Dim pen_Indicator As New Pen(Color.RoyalBlue, 2)
            pen_Indicator.DashStyle = DashStyle.Dot
            g.DrawPath(pen_Indicator, gpIndicator_Line)


            Dim penCircle As New Pen(Color.Blue, 2)


            g.DrawPath(penCircle, gpTankBoundary)


            g.RotateTransform(dialRotation)

            g.DrawPath(Pens.Black, gpVerticalLine)
            g.DrawPath(Pens.Black, gpHorizontalLine)

            Dim pn As New Pen(Color.Red, 3)
            pn.EndCap = LineCap.ArrowAnchor

            g.DrawPath(pn, gpVertical_IndicatorLine)


            g.DrawPath(Pens.White, gpNorth_Inner)

            g.DrawPath(Pens.White, gpSouth_Inner)
            g.DrawPath(Pens.White, gpEast_Inner)
            g.DrawPath(Pens.White, gpWest_Inner)


            g.Flush()

            ' Clears the translate and rotate so the caller's Graphics is left untransformed for
            ' later drawing.
            g.ResetTransform()

            GC.Collect()
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Builds a full printable layout. Plates, track, transverse and defects are drawn first, then
    ''' defect polygons. Annular is drawn into a separate bitmap. Hollow plate outlines come next,
    ''' then optional patches and UT prove-ups, the annular overlay, the compass and the datum
    ''' arrows. A clone of the bitmap is returned.
    ''' </summary>
    Public Function PrintControl(ByVal g As Graphics, ByVal ctrl As Control) As Bitmap



        ' Current view scroll offsets are kept so they can be put back after drawing from the
        ' origin.
        Dim XDIM As Integer = ScrollOffsetX
        Dim YDIM As Integer = ScrollOffsetY

        ScrollOffsetX = 0
        ScrollOffsetY = 0

        ctrl.Cursor = Cursors.WaitCursor
        Dim FillData As New FillGraphicData
        Dim GD As New GraphicsData
        Dim CC As New ColourClass


        Dim SourceBMP As New Bitmap(ctrl.Width, ctrl.Height)
        ' When no data is loaded, the blank control-sized bitmap is returned without drawing.
        If LoadFlag = False Then Return SourceBMP

        ' Max-track mode hands the whole image to PrintMaxTrack and returns early, after restoring
        ' the offsets.
        If ShowMaxTrack = True Then

            SourceBMP = PrintMaxTrack(ctrl)
            ScrollOffsetX = XDIM
            ScrollOffsetY = YDIM
            Return SourceBMP.Clone


        End If


        Dim SourceGraphics As Graphics = Graphics.FromImage(SourceBMP)

        Dim ABMP_PRINT As New Bitmap(ctrl.Width, ctrl.Height)
        Dim GR_PRINT As Graphics = Graphics.FromImage(ABMP_PRINT)


        GR_PRINT.Clear(Color.White)

        PlateDrawing(SourceGraphics)
        TrackDrawing(SourceGraphics, ctrl, False)

        TransverseDrawing(SourceGraphics, ctrl, False)

        DefectDrawing(SourceGraphics, ctrl)

        ' ShowPatches temporarily takes the print setting so polygon and annular drawing follow
        ' PrintPatchesOnTank. It is restored right after AnnularDrawing.
        Dim TemporaryShowPatches As Boolean = ShowPatches
        ShowPatches = PrintPatchesOnTank

        DrawDefectPolygons(SourceGraphics, ctrl)

        ' Annular output goes to GR_PRINT/ABMP_PRINT, not SourceGraphics. It is merged further
        ' down.
        AnnularDrawing(ctrl, GR_PRINT, ABMP_PRINT, True, True, False, False, ShowMaxTrack, True, True, False)
        ShowPatches = TemporaryShowPatches

        ' Outlines are drawn after the fills so plate edges and references sit on top of them.
        PlateDrawingHollow(SourceGraphics, True, DrawTankPlateReference)

        If PrintPatchesOnTank = True Then

            Dim PAtch As New Patch

            Try
                ' One Try per level means a failing plate skips only that plate. A failing row
                ' skips the rest of that row, and a failure outside the loops ends patch drawing.
                For I As Integer = 0 To TankData.Tank.Row.Length - 1
                    Try
                        For j As Integer = 0 To GraphicsData.DrawData.Row(I).PlateArr.Length - 1
                            Try
                                PAtch.DrawTankPatches(SourceGraphics, I, j, Scale, ShowPatchNumbers, False)
                            Catch ex As Exception

                            End Try

                        Next
                    Catch EX As Exception

                    End Try
                Next
            Catch ex As Exception

            End Try

        End If


        If DrawUTProveUps = True Then


            Dim UTPU As New UTProveUP

            Try
                For I As Integer = 0 To TankData.Tank.Row.Length - 1
                    Try
                        For j As Integer = 0 To GraphicsData.DrawData.Row(I).PlateArr.Length - 1
                            Try
                                UTPU.DrawUTProveUP_Tank(SourceGraphics, I, j, Scale, True, False)


                            Catch ex As Exception

                            End Try

                        Next
                    Catch EX As Exception

                    End Try
                Next
            Catch ex As Exception

            End Try

        End If

        ' Fewer than three annular plates leaves the annular bitmap unused. Otherwise, pixels of
        ' exactly Color.Snow become transparent so the layers beneath show through them.
        If TankData.Tank.Annular.NoOfPlates >= 3 Then

            ABMP_PRINT.MakeTransparent(Color.Snow)
            SourceGraphics.DrawImage(ABMP_PRINT, 0, 0)

        End If

        DrawNorth(SourceGraphics, ctrl)

        DrawTankDatum(SourceGraphics, SourceBMP)
        PrintControl = SourceBMP.Clone

        ScrollOffsetX = XDIM
        ScrollOffsetY = YDIM

    End Function
    ''' <summary>
    ''' Renders the layout at a fixed zoom of 0.7 with defects and patches suppressed. Shapes are
    ''' added onto a copy, and a clone including those shapes is returned. Tank data, zoom and
    ''' offsets are saved first and written back after the Try block, including when an exception
    ''' was swallowed.
    ''' </summary>
    Public Function PrintControlAPP(ByVal g As Graphics, ByVal ctrl As Control, ByVal CheckBox1 As Boolean) As Bitmap

        Dim XDIM As Integer = ScrollOffsetX
        Dim YDIM As Integer = ScrollOffsetY

        ScrollOffsetX = 0
        ScrollOffsetY = 0
        ' The current tank is kept in TEMP_Tank and assigned back to TankData.Tank at the end.
        TankData.TEMP_Tank = TankData.Tank
        ' ZoomAppru is set before being saved, so TempzoomAppru is always 0.7 and that is the
        ' value restored. TEMPX_W and TEMPY_W capture the already-zeroed offsets, and the final
        ' restore from XDIM and YDIM overrides them.
        ZoomAppru = 0.7
        Dim TEMPX_W As Integer = ScrollOffsetX
        Dim TEMPY_W As Integer = ScrollOffsetY
        Dim TempZoomFactor As Double = ZoomFactor
        Dim TempzoomAppru As Double = ZoomAppru

        ScrollOffsetX = 0
        ScrollOffsetY = 0
        ZoomFactor = ZoomAppru

        Dim SourceBMP As New Bitmap(ctrl.Width, ctrl.Height)

        PrintControlAPP = SourceBMP
        Try


            ctrl.Cursor = Cursors.WaitCursor
            Dim FillData As New FillGraphicData
            Dim GD As New GraphicsData
            Dim CC As New ColourClass

            ' FillControl runs before the LoadFlag check. With no data loaded, the blank SourceBMP
            ' already assigned as the result is returned.
            FillData.FillControl(ctrl, False, False, False)
            If LoadFlag = False Then Exit Function

            Dim SourceGraphics As Graphics = Graphics.FromImage(SourceBMP)
            Dim bmp As New Bitmap(ctrl.Width, ctrl.Height)

            Dim AppBMP1 As New Bitmap(10, 10)

            ' The existing shared AppBMP is backed up because it is overwritten below. If cloning
            ' fails, there is no backup and the new rendering stays in AppBMP.
            If AppBMP IsNot Nothing Then
                Try
                    AppBMP1 = AppBMP.Clone
                Catch ex As Exception
                    AppBMP1 = Nothing
                End Try

            Else
                AppBMP1 = Nothing
            End If


            Dim ABMP_PRINT As New Bitmap(ctrl.Width, ctrl.Height)
            Dim GR_PRINT As Graphics = Graphics.FromImage(ABMP_PRINT)
            Dim GR_APP As Graphics = Graphics.FromImage(bmp)

            GR_PRINT.Clear(Color.White)
            GR_APP.DrawImage(SourceBMP, 0, 0)
            PlateDrawing(GR_APP)

            ' DefectCheck is forced off while track, transverse and annular are drawn so defects
            ' are left out of this image. It is restored straight afterwards.
            Dim TP_showDefectCheck As Boolean = DefectCheck
            DefectCheck = False
            TrackDrawing(GR_APP, ctrl, False)

            TransverseDrawing(GR_APP, ctrl, False)

            Dim TCS As Boolean = ShowPatches
            ShowPatches = False
            AnnularDrawing(ctrl, GR_PRINT, ABMP_PRINT, False, True, False, False, ShowMaxTrack, False, False, False)
            ShowPatches = TCS

            DefectCheck = TP_showDefectCheck

            PlateDrawingHollow(GR_APP, False, False)
            If TankData.Tank.Annular.NoOfPlates >= 3 Then

                GR_APP.DrawImage(ABMP_PRINT, 0, 0)


            End If

            DrawNorth(GR_APP, ctrl)    ' This is the diamond circle, NOT the actual plate north datum

            Dim TextCheck1 As Boolean = TextCheck


            DrawTankDatum(GR_APP, bmp)
            ' AppBMP receives the image without shapes. Shapes are then drawn onto AppBMP itself,
            ' so the returned clone includes them while bmp does not.
            AppBMP = bmp.Clone
            Dim GR_APPCopy As Graphics = Graphics.FromImage(AppBMP)
            Try

                DrawShapes(GR_APPCopy, ctrl, True, False)

            Catch ex As Exception

            End Try

            PrintControlAPP = AppBMP.Clone

            ' The earlier AppBMP is put back when a backup exists. Otherwise AppBMP keeps this
            ' call's rendering.
            If AppBMP1 IsNot Nothing Then

                AppBMP = AppBMP1.Clone

            End If

            GC.Collect(1)

        Catch ex As Exception

        End Try

        TankData.Tank = TankData.TEMP_Tank
        ZoomAppru = TempzoomAppru
        ScrollOffsetX = TEMPX_W
        ScrollOffsetY = TEMPY_W
        ZoomFactor = TempZoomFactor
        ScrollOffsetX = XDIM
        ScrollOffsetY = YDIM





    End Function


    ''' <summary>
    ''' Draws two red 12 px arrows at the bottom-left as datum axes. For a 600 px high bitmap, the
    ''' vertical arrow runs from (20,586) up to (20,494) and the horizontal one from (20,580) right
    ''' to (115,580).
    ''' </summary>
    Public Sub DrawTankDatum(ByVal g As Graphics, ByVal BackBuffer As Bitmap)
        Dim pn As New Pen(Color.Red, 12)

        pn.EndCap = LineCap.ArrowAnchor
        g.DrawLine(pn, 20, BackBuffer.Height - 14, 20, BackBuffer.Height - 106)
        pn.Dispose()

        Dim pn2 As New Pen(Color.Red, 12)
        pn2.EndCap = LineCap.ArrowAnchor
        g.DrawLine(pn2, 20, BackBuffer.Height - 20, 20 + 95, BackBuffer.Height - 20)

        pn2.Dispose()

        Dim f As New Font("Arial", 8.0F)


    End Sub

    ''' <summary>
    ''' Same pair of arrows as DrawTankDatum, shifted up by 20 px: vertical from H-34 to H-126,
    ''' horizontal at H-40.
    ''' </summary>
    Public Sub DrawTankDatum_Offset(ByVal g As Graphics, ByVal BackBuffer As Bitmap)
        Dim pn As New Pen(Color.Red, 12)

        pn.EndCap = LineCap.ArrowAnchor
        g.DrawLine(pn, 20, BackBuffer.Height - 34, 20, BackBuffer.Height - 126)
        pn.Dispose()

        Dim pn2 As New Pen(Color.Red, 12)
        pn2.EndCap = LineCap.ArrowAnchor
        g.DrawLine(pn2, 20, BackBuffer.Height - 40, 20 + 95, BackBuffer.Height - 40)

        pn2.Dispose()

        Dim f As New Font("Arial", 8.0F)
    End Sub


    ''' <summary>
    ''' Builds a plate-layout image with plates, hollow outlines, optional patches, coordinate text,
    ''' annular overlay, compass and datum, but no track or defects. The result is set to sourceBMP
    ''' before drawing, so an exception returns whatever was drawn so far.
    ''' </summary>
    Public Function PrintPlateLayoutControl(ByVal g As Graphics, ByVal ctrl As Control) As Bitmap

        Dim sourceBMP As New Bitmap(ctrl.Width, ctrl.Height)
        PrintPlateLayoutControl = sourceBMP
        Try



            Dim XDIM As Integer = ScrollOffsetX
            Dim YDIM As Integer = ScrollOffsetY
            ScrollOffsetX = 0
            ScrollOffsetY = 0
            ctrl.Cursor = Cursors.WaitCursor
            Dim FillData As New FillGraphicData
            Dim GD As New GraphicsData
            Dim CC As New ColourClass

            ' Leaving the Try with no data loaded returns the blank bitmap.
            If LoadFlag = False Then Exit Try

            Dim sourceGraphic As Graphics = Graphics.FromImage(sourceBMP)
            Dim annularbmpPrint As New Bitmap(ctrl.Width, ctrl.Height)

            Dim grPrint As Graphics = Graphics.FromImage(annularbmpPrint)


            grPrint.Clear(Color.White)

            PlateDrawing(sourceGraphic)

            Dim TemporaryShowPatches As Boolean = ShowPatches

            ShowPatches = False

            ' The final argument is True here and False in the other exports, which is the only
            ' switch this layout adds to annular drawing.
            AnnularDrawing(ctrl, grPrint, annularbmpPrint, False, False, False, False, ShowMaxTrack, False, False, True)
            ShowPatches = TemporaryShowPatches

            ' PrintLargeRefs is raised only for the duration of the hollow-outline call and
            ' lowered straight after.
            PrintLargeRefs = True

            PlateDrawingHollow(sourceGraphic, True, DrawTankPlateReference)
            PrintLargeRefs = False


            ' This path uses DrawPatchesOnTanks, not PrintPatchesOnTank. It passes False for patch
            ' numbers and True for the last argument.
            If DrawPatchesOnTanks = True Then

                Dim PAtch As New Patch

                Try
                    For I As Integer = 0 To TankData.Tank.Row.Length - 1
                        Try
                            For j As Integer = 0 To GraphicsData.DrawData.Row(I).PlateArr.Length - 1
                                Try
                                    PAtch.DrawTankPatches(sourceGraphic, I, j, Scale, False, True)
                                Catch ex As Exception

                                End Try

                            Next
                        Catch EX As Exception

                        End Try
                    Next
                Catch ex As Exception

                End Try

            End If

            ' Coordinate text is drawn before the annular overlay, so the overlay covers it
            ' wherever they overlap.
            DrawCoordinateText(sourceGraphic)


            If TankData.Tank.Annular.NoOfPlates >= 3 Then

                sourceGraphic.DrawImage(annularbmpPrint, 0, 0)

            End If


            DrawNorth(sourceGraphic, ctrl)


            'end of drawing all plate layout

            DrawTankDatum(sourceGraphic, sourceBMP)


            PrintPlateLayoutControl = sourceBMP.Clone


            ScrollOffsetX = XDIM
            ScrollOffsetY = YDIM


        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Returns the corner of the plate's drawn rectangle named by its datum code; the comparison
    ''' ignores case through ToUpper. For a rect at (100,50) sized 200x80, BR gives (300,130), BL
    ''' (100,130), TR (300,50) and TL (100,50). Any other code returns (0,0). Row and Plate must be
    ''' valid in both TankData and DrawData.
    ''' </summary>
    Public Function GetOriginOfPlate(ByVal Row As Integer, ByVal Plate As Integer) As Point
        Dim PlateDatum As String
        Dim Pt As New Point
        PlateDatum = TankData.Tank.Row(Row).Plates(Plate).TankDatum.ToString.ToUpper()
        With GraphicsData.DrawData.Row(Row).PlateArr(Plate)


            Select Case PlateDatum
                Case "BR"

                    Pt.X = .PlateRect.X + .PlateRect.Width
                    Pt.Y = .PlateRect.Y + .PlateRect.Height

                Case "BL"
                    Pt.X = .PlateRect.X
                    Pt.Y = .PlateRect.Y + .PlateRect.Height
                Case "TR"
                    Pt.X = .PlateRect.X + .PlateRect.Width
                    Pt.Y = .PlateRect.Y
                Case "TL"
                    Pt.X = .PlateRect.X
                    Pt.Y = .PlateRect.Y
            End Select


        End With

        Return Pt

    End Function

    ''' <summary>
    ''' Maps the datum code to a sign pair. X is +1 for a left datum and -1 for a right one; Y is +1
    ''' for a bottom datum and -1 for a top one. For example, BR gives (-1,1). An unrecognised code
    ''' returns (0,0).
    ''' </summary>
    Public Function CalculatePolygonPlatePosition(ByVal Row As Integer, ByVal Plate As Integer) As Point
        Dim PlateDatum As String
        Dim Pt As New Point
        PlateDatum = TankData.Tank.Row(Row).Plates(Plate).TankDatum.ToString.ToUpper()

        Select Case PlateDatum
            Case "BR"

                Pt.X = -1
                Pt.Y = 1

            Case "BL"
                Pt.X = 1
                Pt.Y = 1
            Case "TR"

                Pt.X = -1
                Pt.Y = -1
            Case "TL"
                Pt.X = 1
                Pt.Y = -1

        End Select


        Return Pt

    End Function


End Class
