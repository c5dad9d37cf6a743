' The partial Printing class's tank-report page routines each draw one kind of page onto the
' PrintPageEventArgs graphics surface (cover, whole tank, plate layout, symbol view, annular
' plate, tank and plate statistics, defect lists) and stamp a "current/total" page number. On
' DocTank.BeginPrint, PrintReport calls SetUpPrint to reset the shared counters and save the
' user's view settings. It then runs PrintTank over a throwaway bitmap until no pages remain,
' which fixes PageCount. It then restores the view through DocTank_EndPrint and calls SetUpPrint
' again, so the real pass starts from the same state. Several routines briefly change shared
' CommonAtt and PlateCoor values to render for paper and put them back afterwards.
Option Explicit On

Imports System.Drawing.Printing
Imports FloormapVS.Common
Imports FloormapVS.SinglePlateStruct
Imports FloormapVS.GraphicsData
Imports FloormapVS.TankData

Partial Public Class Printing

    'Variables used to keep track of what has been 
    'printed and what still needs to be printed

    'Figuring out zoom level

    Private TempCommon_CurrentSurface_3D As Object

    ''' <summary>
    ''' Renders one annular plate into the right three quarters of the margin area. The render frame
    ''' is 1.2 times the page, and its width is first cut to 75%: a page 1100 wide gives b.Width =
    ''' CInt(1100 * 0.75 * 1.2) = 990. DrawAnnulars then picks a scale so the plate fits
    ''' annularRect's width.
    ''' </summary>
    Private Sub PrintAnnular(e As PrintPageEventArgs, ByVal annularNumber As Integer)
        Dim SD As New DrawAnnulars
        Dim b As New PictureBox
        'Set size and scale of the frame for the printing
        'on the tank
        b.Width = CInt(e.PageBounds.Size.Width * 0.75 * 1.2)
        b.Height = CInt(e.PageBounds.Size.Height * 1.2)
        CommonAtt.AnnularScale = 1.0

        'Setting the distance that the Row 1 is from the 
        'center of the frame to 0

        'Set up for the printing
        Dim R As Rectangle
        R.Width = e.MarginBounds.Size.Width
        R.Height = e.MarginBounds.Size.Height
        ' The on-screen pan and edit offsets are saved here and zeroed below, so the printed plate
        ' is not shifted by the user's current view; the same values are written back once the
        ' bitmap exists.
        Dim tempAnnularX As Single = CommonAtt.AnnularViewX
        Dim tempAnnularY As Single = CommonAtt.AnnularViewY
        Dim tempOffsetX As Integer = CommonAtt.EditOffsetX
        Dim tempOffsetY As Integer = CommonAtt.EditOffsety
        CommonAtt.EditOffsetX = 0
        CommonAtt.EditOffsety = 0
        CommonAtt.AnnularViewX = 0
        CommonAtt.AnnularViewY = 0
        ' For the length of the drawing, the print option PrintPatchesOnTank decides whether
        ' patches appear, not the on-screen ShowPatches toggle.
        Dim Show_Patches As Boolean = CommonAtt.ShowPatches
        CommonAtt.ShowPatches = CommonAtt.PrintPatchesOnTank

        Dim g As Graphics
        g = e.Graphics
        Dim bitmapTank As New Bitmap(b.Width, b.Height)
        ' The left quarter of the margin width stays free. A margin 800 wide gives a rectangle at
        ' X = 200 that is 600 wide and the full margin height.
        Dim annularRect As Rectangle = New Rectangle(CInt(e.MarginBounds.Size.Width * 0.25), 0, CInt(e.MarginBounds.Size.Width * 0.75), e.MarginBounds.Size.Height)

        Dim scale = SD.EstimateAnnularPrintScale(b, annularRect.Width, annularNumber)
        bitmapTank = SD.DrawAnnular(b, scale, annularNumber, False, False)

        'Set everything back to normal 
        CommonAtt.EditOffsetX = tempOffsetX
        CommonAtt.EditOffsety = tempOffsetY
        CommonAtt.AnnularViewX = tempAnnularX
        CommonAtt.AnnularViewY = tempAnnularY
        CommonAtt.ShowPatches = Show_Patches

        ' Drawing onto the page needs none of the shared view values, so they are already restored
        ' here; the bitmap is disposed straight after it is used.
        g.DrawImage(bitmapTank, annularRect)
        bitmapTank.Dispose()

        PrintPageNumber(g, e, Location.Bottom_Right)
    End Sub

    ''' <summary>
    ''' Statistics.Bar draws the tank-wide bar chart directly onto the page graphics; the PictureBox
    ''' only carries the margin size as the drawing area.
    ''' </summary>
    Private Sub PrintTankStats(ByVal e As PrintPageEventArgs)
        Dim SD As New Statistics
        Dim g As Graphics
        g = e.Graphics

        Dim TankBar2 As New PictureBox
        TankBar2.Width = e.MarginBounds.Size.Width
        TankBar2.Height = e.MarginBounds.Size.Height
        TankBar2.Left = 0
        TankBar2.Top = 0
        SD.Bar(TankBar2, g)

    End Sub

    ''' <summary>
    ''' Same as PrintTankStats, but BarPlate draws the statistics of the single plate given by Row
    ''' and Plate.
    ''' </summary>
    Private Sub PrintPlateStats(ByVal e As PrintPageEventArgs, ByVal Row As Integer, ByVal Plate As Integer)
        Dim plateSD As New Statistics
        Dim g As Graphics
        g = e.Graphics

        Dim TankBar2 As New PictureBox
        TankBar2.Width = e.MarginBounds.Width
        TankBar2.Height = e.MarginBounds.Height
        plateSD.BarPlate(Row, Plate, TankBar2, g)

    End Sub

    ''' <summary>
    ''' Builds the defect grid for one plate and prints it, returning whatever PrintPlateList
    ''' reports. Row and Plate arrive one-based: the blob lookup gets them minus one, while
    ''' PlateCoor is set to the one-based values for CreateList.
    ''' </summary>
    Private Function PrintPlateDefectList(ByVal e As PrintPageEventArgs, ByVal Row As Integer, ByVal Plate As Integer) As Boolean
        Dim statistic As New Statistics
        Dim g As Graphics
        g = e.Graphics
        Dim DG As DataGridView
        Dim DefectListDrawing As PictureBox
        DefectListDrawing = New PictureBox

        DefectListDrawing.Width = e.MarginBounds.Width
        DefectListDrawing.Height = e.MarginBounds.Height
        ' DrawAnnularPlate is forced False while the list is built, because this is a bottom-plate
        ' list, and is restored before printing.
        Dim TempAnnularDraw As Boolean = CommonAtt.DrawAnnularPlate
        CommonAtt.DrawAnnularPlate = False

        DG = New DataGridView
        Dim RecPls As New DefectRectangles
        RecPls.GetDefectBlobs_Single_Plate(Row - 1, Plate - 1)
        Dim TempPlateCoorRow As Integer = PlateCoor.Row
        Dim TempPlateCoorPlate As Integer = PlateCoor.Plate
        PlateCoor.Row = Row
        PlateCoor.Plate = Plate
        With RecPls
            .CreateList(DG, False)
            ' PlateCoor and DrawAnnularPlate are put back right after CreateList, so the later
            ' print call and any following page see the user's own selection again.
            PlateCoor.Row = TempPlateCoorRow
            PlateCoor.Plate = TempPlateCoorPlate
            CommonAtt.DrawAnnularPlate = TempAnnularDraw

            PrintPlateDefectList = .PrintPlateList(e, DG, Row, Plate)

            PrintPageNumber(g, e, Location.Top_Right)
        End With
    End Function

    ''' <summary>
    ''' The annular counterpart of PrintPlateDefectList. It fills the grid with DrawAnnularPlate
    ''' forced True, restores that flag, then lets PrintAnnularList render the page and returns its
    ''' result.
    ''' </summary>
    Private Function PrintAnnularDefectList(ByVal e As PrintPageEventArgs, ByVal AnnularIndex As Integer) As Boolean
        Dim statistic As New Statistics
        Dim g As Graphics
        g = e.Graphics
        Dim DG As DataGridView
        Dim DefectListDrawing As New PictureBox

        DefectListDrawing.Width = e.MarginBounds.Width
        DefectListDrawing.Height = e.MarginBounds.Height
        ' AnnularIndex is set here and is not restored, so it keeps the printed annular's index
        ' after the method returns.
        CommonAtt.AnnularIndex = AnnularIndex

        Dim TempAnnularDraw As Boolean = CommonAtt.DrawAnnularPlate
        CommonAtt.DrawAnnularPlate = True

        DG = New DataGridView
        Dim RecPls As New DefectRectangles
        RecPls.GetDefectBlobs_Single_Annular(AnnularIndex)

        With RecPls
            .CreateList(DG, True)
            CommonAtt.DrawAnnularPlate = TempAnnularDraw
            PrintAnnularDefectList = .PrintAnnularList(e, DG, AnnularIndex)

            PrintPageNumber(g, e, Location.Top_Right)
        End With
    End Function

    ''' <summary>
    ''' Prepares shared state for a print pass. It zeroes every page, row, plate, patch and annular
    ''' counter, saves the zoom, scale, scroll, layout, surface, draw data and plate coordinates
    ''' into the temp fields that DocTank_EndPrint writes back, and fixes zoom at 0.9 and the
    ''' surface at Both. From the print options it then picks the starting TypeCountAnnular and
    ''' TypeCount values and the page orientation.
    ''' </summary>
    Private Sub SetUpPrint()
        CommonAtt.AnnularCount = 0
        CommonAtt.AnnularPatchCount = 0
        CommonAtt.PlateCount = 0
        CommonAtt.RowCount = 0
        CommonAtt.PatchCount = 0
        DrawingPatchPlateList = True
        ' Saved before being overwritten with SurfaceType.Both; DocTank_EndPrint assigns it back.
        TempCommon_CurrentSurface_3D = CommonAtt.CurrentSurface_3D
        CommonAtt.CurrentSurface_3D = SurfaceType.Both
        CommonAtt.RowCount_PrintDefectList = 0
        nextPage = 0
        NotFirstPage = False
        Area_of_patch_plates_required = 0
        FinishedPlateList = False
        DocTank.OriginAtMargins = True
        ZoomTemp = CommonAtt.ZoomFactor
        CommonAtt.ZoomFactor = 0.9
        ScaleTemp = CommonAtt.Scale
        PlateScaleTemp = PlateCoor.Scale
        DrawDataTemp = GraphicsData.DrawData
        ' DocTank_EndPrint assigns TempPlate back to PlateCoor, so anything a page routine leaves
        ' in PlateCoor is replaced at the end of the job.
        TempPlate = PlateCoor
        ScrollXTemp = CommonAtt.ScrollOffsetX
        ScrollYTemp = CommonAtt.ScrollOffsetY
        LayoutXTemp = CommonAtt.LayoutXMovment
        LayoutYTemp = CommonAtt.LayoutYMovment
        TypeCountAnnular = 0
        CommonAtt.PrintAnnularIndex = 0

        ' Branches are checked in order and the first true one wins. With both
        ' PrintPlateTopAndBottom and PrintPlateTop set, the start value is 0; with only
        ' PrintPlateTop it is 2; with only PrintPlateBottom it is 4; otherwise 0.
        If CommonAtt.PrintPlateTopAndBottom Then
            TypeCountAnnular = 0
        ElseIf CommonAtt.PrintPlateTop Then
            TypeCountAnnular = 2
        ElseIf CommonAtt.PrintPlateBottom Then
            TypeCountAnnular = 4
        Else
            TypeCountAnnular = 0
        End If

        ' The first match wins here too, and And evaluates both sides. For example, with
        ' PrintPlates True, PrintPlateTopAndBottom False, PrintVacPlate False,
        ' PrintPlateDefectList False, PrintPatchList False and PrintPlateTop True, the chain falls
        ' through to TypeCount = 4.
        If CommonAtt.PrintPlates And CommonAtt.PrintPlateTopAndBottom Then
            TypeCount = 0
        ElseIf CommonAtt.PrintVacPlate Then
            TypeCount = 1
        ElseIf CommonAtt.PrintPlateDefectList And CommonAtt.PrintPlateTopAndBottom Then
            TypeCount = 2
        ElseIf CommonAtt.PrintPatchList Then
            TypeCount = 3
        ElseIf CommonAtt.PrintPlateTop Then
            TypeCount = 4
        ElseIf CommonAtt.PrintPlateBottom Then
            TypeCount = 5
        Else
            TypeCount = 0
        End If

        ' The cover page prints portrait, and only in this branch is NotFirstPage set True. The
        ' other top-level options print landscape.
        If CommonAtt.PrintCover Then
            DocTank.DefaultPageSettings.Landscape = False
            NotFirstPage = True
        ElseIf CommonAtt.PrintCompleteTank Then
            DocTank.DefaultPageSettings.Landscape = True
        ElseIf CommonAtt.PrintMaxTrack Then
            DocTank.DefaultPageSettings.Landscape = True
        ElseIf CommonAtt.PrintLayout Then
            DocTank.DefaultPageSettings.Landscape = True
        Else
            ' Plate numbering is switched off only when none of cover, complete tank, max track or
            ' layout is selected.
            CommonAtt.PlateNumberingPrinting = False
            If CommonAtt.PrintSymbols Then
                DocTank.DefaultPageSettings.Landscape = True
            ElseIf CommonAtt.PrintTankIdentifyTopBottom Then
                DocTank.DefaultPageSettings.Landscape = True
            ElseIf CommonAtt.PrintPlateList Then
                DocTank.DefaultPageSettings.Landscape = False
            ElseIf CommonAtt.PrintPatchPlateList Then
                DocTank.DefaultPageSettings.Landscape = False
            ElseIf CommonAtt.PrintUTProveUPList Then
                DocTank.DefaultPageSettings.Landscape = False
            ElseIf CommonAtt.PrintAnnulars Then
                DocTank.DefaultPageSettings.Landscape = True
            ElseIf CommonAtt.PrintPlates Or CommonAtt.PrintPlateDefectList Or CommonAtt.PrintVacPlate Or CommonAtt.PrintPatchList Then
                DocTank.DefaultPageSettings.Landscape = True
            ElseIf Not CommonAtt.AllPlates Then
                Try
                    If CommonAtt.SP.Length > 0 Then
                        DocTank.DefaultPageSettings.Landscape = True
                    End If
                Catch ex As Exception
                End Try
            Else
                DocTank.DefaultPageSettings.Landscape = True
            End If
        End If

        ' Row and plate iteration starts at 1 while the annular counters start at 0, matching the
        ' one-based row/plate and zero-based annular indexing used by the list routines above.
        LoRow = 1
        LoPlate = 1
        RowCount = LoRow
        PlateCount = LoPlate
        CommonAtt.AnnularNumber = 0
        CommonAtt.CurrentAnnular = 0
        CommonAtt.AnnularIndex = 0

        ' The first selected plate becomes the print target. An empty SP array makes SP(0) throw,
        ' and the Catch then leaves the previous PrintSelectedRow and PrintSelectedPlate in place.
        If CommonAtt.SP IsNot Nothing Then
            Try
                PrintSelectedRow = CommonAtt.SP(0).Row
                PrintSelectedPlate = CommonAtt.SP(0).Plate
            Catch ex As Exception
            End Try
        End If
        IndxedPlateCountPrint = 0
    End Sub

    ''' <summary>
    ''' Handles BeginPrint. The whole document is run once off-screen just to learn PageCount, so
    ''' every printed page can show "n/total"; the state is then reset for the real pass.
    ''' </summary>
    Private Sub PrintReport(sender As Object, e As System.Drawing.Printing.PrintEventArgs) Handles DocTank.BeginPrint
        SetUpPrint()
        FinishedAnnularsVerification = False
        PageCount = 0
        TankCount = 0

        'Count the pages before printing
        Dim InfoForm As New InformationForm
        InfoForm.Text = "Please wait: Counting number of pages"
        InfoForm.Label1.Text = "Page count: "
        InfoForm.ShowInTaskbar = False
        InfoForm.TopMost = True
        InfoForm.Show()

        ' A 100 by 100 bitmap and 10 by 10 bounds give PrintTank a Graphics and event args to draw
        ' on, so it can step through every page without a printer. PrintPageCount tells the page
        ' routines that this is the counting pass.
        Dim CountGraphics As Graphics = Graphics.FromImage(New Bitmap(100, 100))
        Dim CountArgs As New PrintPageEventArgs(CountGraphics, New Rectangle(0, 0, 10, 10), New Rectangle(0, 0, 10, 10), New System.Drawing.Printing.PageSettings())
        CountArgs.HasMorePages = True
        TankCount = 0
        CommonAtt.PrintPageCount = True

        ' PageCount is incremented before each PrintTank call, so when PrintTank finally clears
        ' HasMorePages, PageCount equals the number of pages produced.
        While CountArgs.HasMorePages
            PageCount += 1
            PrintTank(CountArgs, True)
            If Not (CommonAtt.PrintPlates Or CommonAtt.PrintVacPlate Or CommonAtt.PrintUTProveUPList Or CommonAtt.PrintPatchPlateList) AndAlso Not CommonAtt.Ignore_Threshold AndAlso Not CountArgs.HasMorePages Then
                Exit While
            End If
            InfoForm.Label1.Text = "Page count: " & PageCount.ToString
            InfoForm.Label1.Update()
            ' DoEvents lets the information form repaint its running count while a long count loop
            ' blocks the UI thread.
            Application.DoEvents()
        End While

        CommonAtt.PrintPageCount = False
        InfoForm.Close()
        CountGraphics.Dispose()

        ' Page number, tank counter and the annular verification flag are cleared so the real pass
        ' numbers pages from the start.
        CurrentPageNumber = 0
        TankCount = 0
        FinishedAnnularsVerification = False
        ' Setup runs a second time because the counting pass advanced the same counters and flags
        ' that the real pages read. The view values the first setup saved are put back before it,
        ' so it saves the user's values again, not those left by the first setup and the count.
        DocTank_EndPrint(sender, e)
        SetUpPrint()
    End Sub

#Region "PrintingAtTank"
    ''' <summary>
    ''' Handles EndPrint and is also called by PrintReport between the counting pass and the real
    ''' pass. It writes back every value SetUpPrint saved, so the screen view returns to how the
    ''' user left it.
    ''' </summary>
    Private Sub DocTank_EndPrint(sender As Object, e As System.Drawing.Printing.PrintEventArgs) Handles DocTank.EndPrint

        PlateCoor.Scale = PlateScaleTemp
        CommonAtt.Scale = ScaleTemp
        CommonAtt.ZoomFactor = ZoomTemp
        CommonAtt.ScrollOffsetX = ScrollXTemp
        CommonAtt.ScrollOffsetY = ScrollYTemp
        CommonAtt.LayoutXMovment = LayoutXTemp
        CommonAtt.LayoutYMovment = LayoutYTemp
        CommonAtt.CurrentSurface_3D = TempCommon_CurrentSurface_3D

        GraphicsData.DrawData = DrawDataTemp
        PlateCoor = TempPlate

    End Sub

    ''' <summary>
    ''' Draws the whole-tank picture for the current orientation, then the border and information
    ''' block via TankBorderAndInfo.
    ''' </summary>
    Private Sub PrintWholeTank(ByVal e As PrintPageEventArgs)

        Dim TD As New TankData
        DocTank.OriginAtMargins = True
        DocTank.DocumentName = " 'Report of tank " & TankData.Tank.TankID & "'"

        Dim g As Graphics
        g = e.Graphics
        Dim DD As New DrawGraphicData
        Dim FD As New FillGraphicData
        Dim ctrl As New System.Windows.Forms.Control
        Dim TankPicure As Bitmap
        Dim R As New Rectangle

        R = New Rectangle
        R.Width = e.MarginBounds.Size.Width
        R.Height = e.MarginBounds.Size.Height
        R.X = 0
        R.Y = 0

        Dim dest As New RectangleF
        Dim src As New RectangleF
        Dim Prop As Double

        ' Portrait: the tank fills the full margin width and 75% of its height, is drawn 1:1
        ' because src equals dest, has max-track display turned off for the capture, and gets a
        ' bottom-right page number.
        If Not e.PageSettings.Landscape Then
            dest.Width = e.MarginBounds.Size.Width
            dest.Height = e.MarginBounds.Size.Height
            dest.X = 0
            dest.Y = 0
            src = dest
            ctrl.Width = e.MarginBounds.Size.Width
            ctrl.Height = CInt(e.MarginBounds.Size.Height * 0.75)
            ctrl.Left = 0
            ctrl.Top = 0
            Dim MaxTrack As Boolean = CommonAtt.ShowMaxTrack
            CommonAtt.ShowMaxTrack = False

            FD.FillControl(ctrl, True, False, False)
            TankPicure = DD.PrintControl(g, ctrl)
            g.DrawImage(TankPicure, dest, src, GraphicsUnit.Pixel)

            Call TankBorderAndInfo(e.PageSettings.Landscape, e, g)
            CommonAtt.ShowMaxTrack = MaxTrack
            PrintPageNumber(g, e, Location.Bottom_Right)


        Else

            ' Landscape: the control is 75% of the margin width. DrawImage takes the destination
            ' rectangle first, so the rectangle named src is where the picture lands: with a
            ' margin 1000 wide it is drawn at X = 250, 750 wide, leaving the left quarter free.
            ' This branch draws no page number.
            dest.Width = e.MarginBounds.Size.Width * 0.75
            dest.Height = e.MarginBounds.Size.Height
            dest.X = 0
            dest.Y = 0


            src.Width = e.MarginBounds.Size.Width * 0.75
            src.Height = e.MarginBounds.Size.Height
            src.X = e.MarginBounds.Size.Width * 0.25
            src.Y = 0


            ctrl.Width = CInt(e.MarginBounds.Size.Width * 0.75)
            ctrl.Height = e.MarginBounds.Size.Height
            ctrl.Left = 0
            ctrl.Top = 0
            FD.FillControl(ctrl, True, False, False)
            TankPicure = DD.PrintControl(g, ctrl)
            g.DrawImage(TankPicure, src, dest, GraphicsUnit.Pixel)

            Call TankBorderAndInfo(e.PageSettings.Landscape, e, g)

        End If

    End Sub

    ''' <summary>
    ''' Uses the same portrait and landscape geometry as PrintWholeTank but renders through
    ''' PrintPlateLayoutControl. It passes the orientation to TankBorderAndInfo as a literal, leaves
    ''' ShowMaxTrack alone and draws no page number.
    ''' </summary>
    Private Sub PrintLayoutTank(ByVal e As PrintPageEventArgs)

        Dim TD As New TankData
        DocTank.OriginAtMargins = True
        DocTank.DocumentName = " 'Report of tank " & TankData.Tank.TankID & "'"

        Dim g As Graphics
        g = e.Graphics
        Dim DD As New DrawGraphicData
        Dim FD As New FillGraphicData
        Dim ctrl As New System.Windows.Forms.Control
        Dim TankPicure As Bitmap
        Dim R As New Rectangle

        R = New Rectangle
        R.Width = e.MarginBounds.Size.Width
        R.Height = e.MarginBounds.Size.Height
        R.X = 0
        R.Y = 0

        Dim dest As New RectangleF
        Dim src As New RectangleF
        Dim Prop As Double

        If Not e.PageSettings.Landscape Then
            dest.Width = e.MarginBounds.Size.Width
            dest.Height = e.MarginBounds.Size.Height
            dest.X = 0
            dest.Y = 0
            src = dest
            ctrl.Width = e.MarginBounds.Size.Width
            ctrl.Height = CInt(e.MarginBounds.Size.Height * 0.75)
            ctrl.Left = 0
            ctrl.Top = 0

            FD.FillControl(ctrl, True, False, False)
            TankPicure = DD.PrintPlateLayoutControl(g, ctrl)
            g.DrawImage(TankPicure, dest, src, GraphicsUnit.Pixel)

            Call TankBorderAndInfo(False, e, g)
        Else
            dest.Width = e.MarginBounds.Size.Width * 0.75
            dest.Height = e.MarginBounds.Size.Height
            dest.X = 0
            dest.Y = 0


            src.Width = e.MarginBounds.Size.Width * 0.75
            src.Height = e.MarginBounds.Size.Height
            src.X = e.MarginBounds.Size.Width * 0.25
            src.Y = 0


            ctrl.Width = CInt(e.MarginBounds.Size.Width * 0.75)
            ctrl.Height = e.MarginBounds.Size.Height
            ctrl.Left = 0
            ctrl.Top = 0
            FD.FillControl(ctrl, True, False, False)
            TankPicure = DD.PrintPlateLayoutControl(g, ctrl)
            g.DrawImage(TankPicure, src, dest, GraphicsUnit.Pixel)

            Call TankBorderAndInfo(True, e, g)

        End If
    End Sub

    ''' <summary>
    ''' Draws the symbol view. PrintSymbols, Show_Picture_references and PrintArrowIdentifier are
    ''' set and left set; Scale, ZoomAppru and ZoomFactor are saved and restored at the end of the
    ''' With block.
    ''' </summary>
    Private Sub PrintAPPTank(ByVal e As PrintPageEventArgs)

        Dim TD As New TankData
        DocTank.OriginAtMargins = True
        DocTank.DocumentName = " 'Report of tank " & TankData.Tank.TankID & "'"

        CommonAtt.PrintSymbols = True

        Dim g As Graphics
        g = e.Graphics

        Dim DD As New DrawGraphicData
        Dim FD As New FillGraphicData
        Dim ctrl As New System.Windows.Forms.PictureBox
        ctrl.Width = e.MarginBounds.Size.Width
        ctrl.Height = CInt(e.MarginBounds.Size.Height * 0.75)
        ctrl.Left = 0
        ctrl.Top = 0


        Dim TankPicure As Bitmap
        Dim R As New Rectangle
        R.Width = e.MarginBounds.Size.Width
        R.Height = CInt(e.MarginBounds.Size.Height * 0.75)
        R.X = 0
        R.Y = 0

        Dim dest As New RectangleF
        Dim src As New RectangleF

        With CommonAtt
            .Show_Picture_references = False
            Dim tempScale As Double = .Scale
            Dim tempAppruZoom As Double = .ZoomAppru
            Dim tempZoom As Double = .ZoomFactor
            .ZoomFactor = 0.9
            ' ZoomAppru follows the fixed print zoom: 0.9 * 1.08 = 0.972.
            .ZoomAppru = .ZoomFactor * 1.08
            .PrintArrowIdentifier = True

            If Not e.PageSettings.Landscape Then
                dest.Width = e.MarginBounds.Size.Width
                dest.Height = e.MarginBounds.Size.Height
                dest.X = 0
                dest.Y = 0
                src = dest
                ctrl.Width = e.MarginBounds.Size.Width
                ctrl.Height = CInt(e.MarginBounds.Size.Height * 0.75)
                ctrl.Left = 0
                ctrl.Top = 0

                FD.FillControl(ctrl, True, False, False)
                TankPicure = DD.PrintControlAPP(g, ctrl, True)
                g.DrawImage(TankPicure, dest, src, GraphicsUnit.Pixel)

                Call TankBorderAndInfo(False, e, g)
            Else
                ' In landscape the control is rendered 1.35 times the margin size, and its
                ' top-left region of that size is scaled into a rectangle of 0.75 times the
                ' margin, offset by a quarter of the width and an eighth of the height. For a 1000
                ' by 700 margin, a 1350 by 945 region lands at (250, 87.5) as 750 by 525, a shrink
                ' of about 0.556.
                Dim scale_tank As Double = 1.35
                Dim scale_legend As Double = 0.75
                dest.Width = e.MarginBounds.Size.Width * scale_tank
                dest.Height = e.MarginBounds.Size.Height * scale_tank
                dest.X = 0
                dest.Y = 0

                src.Width = e.MarginBounds.Size.Width * scale_legend
                src.Height = e.MarginBounds.Size.Height * scale_legend
                src.X = e.MarginBounds.Size.Width * (1 - scale_legend)
                src.Y = e.MarginBounds.Size.Height * ((1 - scale_legend) / 2)

                ctrl.Width = CInt(e.MarginBounds.Size.Width * scale_tank)
                ctrl.Height = CInt(e.MarginBounds.Size.Height * scale_tank)
                ctrl.Left = 0
                ctrl.Top = 0
                FD.FillControl(ctrl, True, False, False)
                TankPicure = DD.PrintControlAPP(g, ctrl, True)
                g.DrawImage(TankPicure, src, dest, GraphicsUnit.Pixel)
                Dim temp_PrintCompleteTank As Boolean = False

                ' PrintCompleteTank is cleared only for the TankBorderAndInfo call, so that
                ' routine sees it False on this page, and it is then set back to its earlier
                ' value.
                If CommonAtt.PrintCompleteTank Then
                    temp_PrintCompleteTank = True
                    CommonAtt.PrintCompleteTank = False
                End If
                Call TankBorderAndInfo(True, e, g)

                CommonAtt.PrintCompleteTank = temp_PrintCompleteTank

            End If

            .Scale = tempScale
            .ZoomAppru = tempAppruZoom
            .ZoomFactor = tempZoom
        End With
    End Sub
#End Region

    ''' <summary>
    ''' Writes "CurrentPageNumber/PageCount" in Arial 8 in one corner of the margin area. Right and
    ''' bottom placements are inset by 3 units using the measured text width and the font's line
    ''' height: a margin 800 wide and text 20 wide put the number at X = 777. Top_Left has no inset,
    ''' and Bottom_Left is inset only vertically.
    ''' </summary>
    Private Sub PrintPageNumber(ByRef g As Graphics, ByVal e As PrintPageEventArgs, ByVal PageCountLocation As Location)
        Dim R As New Rectangle
        'This is the boundary of how 
        'large the printing of the 
        'Tank will be on the page
        R = New Rectangle
        R.Width = e.MarginBounds.Size.Width
        R.Height = e.MarginBounds.Size.Height
        R.X = 0
        R.Y = 0
        Dim F1 As Font = New Font("Arial", 8, FontStyle.Regular)
        Dim PageNumber As String = CurrentPageNumber.ToString & "/" & PageCount.ToString
        Dim PNSizeF As SizeF = g.MeasureString(PageNumber, F1)

        Select Case PageCountLocation
            Case Location.Top_Left
                g.DrawString(PageNumber, F1, Brushes.Black, 0, 0)
            Case Location.Top_Right
                g.DrawString(PageNumber, F1, Brushes.Black, R.Width - PNSizeF.Width - 3, 3)
            Case Location.Bottom_Left
                g.DrawString(PageNumber, F1, Brushes.Black, 0, R.Height - F1.Height - 3)
            Case Location.Bottom_Right
                g.DrawString(PageNumber, F1, Brushes.Black, R.Width - PNSizeF.Width - 3, R.Height - F1.Height - 3)
        End Select

    End Sub

    ''' <summary>
    ''' Draws the cover page: a border round the margin area, the company logo, a second logo at the
    ''' bottom right, a centred title, then four bold-label and value rows for client, location,
    ''' tank ID and inspection date, and finally the page number.
    ''' </summary>
    Private Sub PrintCover(ByVal e As PrintPageEventArgs)
        Dim g As Graphics
        g = e.Graphics
        Dim CompanyLogoRecRec As Rectangle
        Dim SilverLogoLevi As Rectangle
        Dim intI As Integer
        Dim msgCode As String
        Dim defaultFont As Font
        Dim fontSize As Integer

        'Sets up a drawing rectangle. The drawing is done inside this rectangle
        Dim R As New Rectangle
        'This is the boundary of how large the printing
        'of the tank will be on the page
        R = New Rectangle
        R.Width = e.MarginBounds.Size.Width
        R.Height = e.MarginBounds.Size.Height
        R.X = 0
        R.Y = 0
        g.DrawRectangle(Pens.Black, R)

        'Draws the logo and the information
        'about the company doing the inspection
        CompanyLogoRecRec.Y = CInt(e.MarginBounds.Size.Height * 0.1)
        CompanyLogoRecRec.Height = CInt(e.MarginBounds.Size.Height * 0.2)
        ' The logo height is 20% of the margin height and its width is that times picture_ratio.
        ' With a height of 1000, the logo is 200 high; ratio 3 makes it 600 wide at X = 5% of the
        ' width, and ratio 1 makes it 200 wide, shifted right by its own width. Any other ratio
        ' leaves X at 0.
        CompanyLogoRecRec.Width = CompanyLogoRecRec.Height * picture_ratio
        If picture_ratio = 3 Then
            CompanyLogoRecRec.X = CInt(e.MarginBounds.Size.Width * 0.05)
        ElseIf picture_ratio = 1 Then
            CompanyLogoRecRec.X = CInt(e.MarginBounds.Size.Width * 0.05 + CompanyLogoRecRec.Width)

        End If


        g.DrawImage(CommonAtt.CompanyLogo, CompanyLogoRecRec)
        SilverLogoLevi.Width = CInt(e.MarginBounds.Size.Width * 0.2)
        SilverLogoLevi.Height = CInt(e.MarginBounds.Size.Height * 0.05)
        ' The second logo sits on the bottom edge of the margin rectangle, 50 units in from the
        ' right edge.
        SilverLogoLevi.X = R.Width - SilverLogoLevi.Width - 50
        SilverLogoLevi.Y = R.Bottom - SilverLogoLevi.Height

        g.DrawImage(Printing.SilverLogo, SilverLogoLevi)


        Dim CompanyInformationRect As New Rectangle
        CompanyInformationRect.Width = e.MarginBounds.Size.Width
        CompanyInformationRect.Height = CInt(e.MarginBounds.Size.Height * 0.1)
        CompanyInformationRect.X = 0
        CompanyInformationRect.Y = R.Bottom - CompanyInformationRect.Height
        CompanyInformationRect.Y = SilverLogoLevi.Y
        Dim sf As StringFormat = New StringFormat(StringFormatFlags.NoWrap)
        sf.Alignment = StringAlignment.Center


        Dim TitleRectF As New RectangleF
        TitleRectF.X = 0
        TitleRectF.Y = e.MarginBounds.Size.Height * 0.35
        TitleRectF.Width = e.MarginBounds.Size.Width
        TitleRectF.Height = e.MarginBounds.Size.Height * 0.05
        ' Font sizes follow the row heights. With a margin height of 1000, the title rectangle is
        ' 50 high, so the title font is 25. The detail fonts get Convert.ToInt32(12.5), which
        ' rounds to the even value 12.
        Dim ReportFont As New Font("Arial", Convert.ToInt32(TitleRectF.Height / 2), FontStyle.Bold)
        Dim ReportSolid As New SolidBrush(Drawing.Color.DarkBlue)
        g.DrawString("Tank Inspection Report", ReportFont, ReportSolid, TitleRectF, sf)


        Dim DateTankICoverPageRect As New RectangleF
        DateTankICoverPageRect.X = 0
        DateTankICoverPageRect.Y = TitleRectF.Y + TitleRectF.Height
        DateTankICoverPageRect.Width = e.MarginBounds.Size.Width
        DateTankICoverPageRect.Height = e.MarginBounds.Size.Height * 0.05
        Dim BoldFont As New Font("Arial", Convert.ToInt32(DateTankICoverPageRect.Height / 4), FontStyle.Bold)
        Dim RegularFont As New Font("Arial", Convert.ToInt32(DateTankICoverPageRect.Height / 4), FontStyle.Regular)
        Dim TD As New TankData
        ' The first detail row starts one row below the rectangle that follows the title, at 45%
        ' of the margin height; each later row moves down by another 5%. Labels start at a
        ' thirtieth of the width and values at a third.
        DateTankICoverPageRect.Y = DateTankICoverPageRect.Y + DateTankICoverPageRect.Height
        g.DrawString("Client:", BoldFont, Brushes.Black, DateTankICoverPageRect.Width / 30, DateTankICoverPageRect.Y)
        g.DrawString(TankData.Tank.Client, RegularFont, Brushes.Black, DateTankICoverPageRect.Width / 3, DateTankICoverPageRect.Y)
        DateTankICoverPageRect.Y = DateTankICoverPageRect.Y + DateTankICoverPageRect.Height
        g.DrawString("Location:", BoldFont, Brushes.Black, DateTankICoverPageRect.Width / 30, DateTankICoverPageRect.Y)
        g.DrawString(TankData.Tank.Location, RegularFont, Brushes.Black, DateTankICoverPageRect.Width / 3, DateTankICoverPageRect.Y)


        DateTankICoverPageRect.Y = DateTankICoverPageRect.Y + DateTankICoverPageRect.Height
        g.DrawString("Tank ID:", BoldFont, Brushes.Black, DateTankICoverPageRect.Width / 30, DateTankICoverPageRect.Y)
        g.DrawString(TankData.Tank.TankID, RegularFont, Brushes.Black, DateTankICoverPageRect.Width / 3, DateTankICoverPageRect.Y)
        DateTankICoverPageRect.Y = DateTankICoverPageRect.Y + DateTankICoverPageRect.Height
        g.DrawString("Inspection Date:", BoldFont, Brushes.Black, DateTankICoverPageRect.Width / 30, DateTankICoverPageRect.Y)
        g.DrawString(TankData.Tank.InspDate, RegularFont, Brushes.Black, DateTankICoverPageRect.Width / 3, DateTankICoverPageRect.Y)

        PrintPageNumber(g, e, Location.Bottom_Right)


    End Sub

End Class
