' Draws the pages of a printed tank-inspection report for single plates, vacuum-test plates and
' annulars. Positions are in hundredths of an inch, measured from 0,0 and sized as fractions of
' e.MarginBounds. PrintPlateData lists plate defects across several pages and keeps its place
' between calls in the class fields TrackCount, DefectCount, TrackCompleted, AllInfo and
' PlateListMorePages, so the rest of a list prints only when it is called again with the same row
' and plate. PrintPlate and PrintVacPlate pass plate drawing to DrawPlate and then add a side
' panel; AnnularBorder and VacPlateBorderInfo build left-hand panels with logo, title, details and
' a list. The panel routines and PrintPlate finish with PrintPageNumber, and the
' Get_Print_Rectangle functions give the plate drawing area for each orientation.
Imports System.Drawing.Printing
Imports System.Drawing
Imports FloormapVS.My.Resources
Imports Newtonsoft.Json
Imports MilaBex
Imports FloormapVS.Common


Partial Public Class Printing

    ''' <summary>
    ''' Lists a plate's defects with loss above 20 as a five-column table, first from its Track
    ''' entries and then from its Transverse entries. Row and Plate arrive 1-based. When the page
    ''' fills, it saves the entry index and the next defect index in TrackCount and DefectCount,
    ''' sets PlateListMorePages and returns, and the next call resumes from there. When both lists
    ''' are finished, it resets all shared paging fields so the next plate starts fresh.
    ''' </summary>
    Private Sub PrintPlateData(e As System.Drawing.Printing.PrintPageEventArgs,
                               Row As Integer,
                               Plate As Integer
                               )
        'enhet för print är 1/100 inch.

        Dim Graph As Drawing.Graphics
        Graph = e.Graphics

        Dim tank As New TankData()
        Dim drFont As Font
        Dim drFontBold As Font

        ' Font size scales with the printable height: a height of 1000 gives 1000*0.9/80 = 11.25,
        ' which Convert.ToInt32 rounds to an 11-point font.
        drFont = New System.Drawing.Font("Arial", Convert.ToInt32(((e.MarginBounds.Size.Height * 0.9) / 80)), FontStyle.Regular)
        drFontBold = New System.Drawing.Font("Arial", Convert.ToInt32(((e.MarginBounds.Size.Height * 0.9) / 80)), FontStyle.Bold)

        ' The header band is the top tenth of the margin area, and the defect rows start right
        ' below it.
        Dim RectHeader As RectangleF
        RectHeader = Nothing
        RectHeader.Width = e.MarginBounds.Width
        RectHeader.Height = e.MarginBounds.Height * 0.1
        RectHeader.X = 0
        RectHeader.Y = 0

        Dim RectSinglePlate As RectangleF
        RectSinglePlate = Nothing
        RectSinglePlate.X = 0
        RectSinglePlate.Y = RectHeader.Bottom
        RectSinglePlate.Width = e.MarginBounds.Width
        RectSinglePlate.Height = e.MarginBounds.Height - RectHeader.Bottom

        Dim TextHeight As Integer
        ' Every row, regular or bold, advances by the bold font's height, so all rows are evenly
        ' spaced.
        TextHeight = drFontBold.Height

        Dim Kolumsizar As Integer
        ' Columns sit at one to five tenths of the width, leaving the first tenth empty; with a
        ' width of 750 they start at 75, 150, 225, 300 and 375.
        Kolumsizar = CType(e.MarginBounds.Size.Width / 10, Integer)  'Row Plate X Y Loss

        Dim FontBrush As SolidBrush

        FontBrush = New System.Drawing.SolidBrush(Color.Black)
        ' The header labels sit on the bottom edge of the header band, two units above the first
        ' defect row.
        RectHeader.Y = (RectHeader.Bottom - drFontBold.Height - 2)
        RectHeader.X = Kolumsizar
        Graph.DrawString("Row", drFontBold, FontBrush, RectHeader)
        RectHeader.X = Kolumsizar * 2
        Graph.DrawString("Plate", drFontBold, FontBrush, RectHeader)
        RectHeader.X = Kolumsizar * 3
        Graph.DrawString("X", drFontBold, FontBrush, RectHeader)
        RectHeader.X = Kolumsizar * 4
        Graph.DrawString("Y", drFontBold, FontBrush, RectHeader)
        RectHeader.X = Kolumsizar * 5
        Graph.DrawString("Loss", drFontBold, FontBrush, RectHeader)
        ' Y goes back to 0 so the rule is drawn along the top of the page area.
        RectHeader.Y = 0
        Graph.DrawLine(Pens.Black, 0, RectHeader.Top, e.MarginBounds.Width, RectHeader.Top)
        ' Converts to zero-based indexes for the Tank arrays; the printed Row and Plate columns
        ' add 1 back.
        Row -= 1
        Plate -= 1
        Dim PrintX As Integer
        Dim PrintY As Integer
        Dim Channel_X As Integer
        Dim Channel_Y As Integer
        Dim Loss As Integer

        ' With AllInfo True on entry, nothing is listed and only the reset at the end runs.
        If AllInfo = False Then
            ' Once the Track list has been fully printed, TrackCompleted makes a resumed call skip
            ' straight to the Transverse entries.
            If TrackCompleted = False Then
                PrintY = TankData.Tank.Row(Row).Plates(Plate).Track.Length - 1
                ' On a first call TrackCount and DefectCount are 0; on a resumed call they point
                ' at the track and defect where the last page stopped.
                For CounterY As Integer = TrackCount To PrintY
                    For CounterX As Integer = DefectCount To TankData.Tank.Row(Row).Plates(Plate).Track(CounterY).DefectArr.Length - 1

                        Loss = TankData.Tank.Row(Row).Plates(Plate).Track(CounterY).DefectArr(CounterX).Loss
                        ' Only losses strictly above 20 are listed, so a loss of exactly 20 is
                        ' left out, and skipped defects take no space on the page.
                        If Loss > 20 Then
                            Channel_X = TankData.Tank.Row(Row).Plates(Plate).Track(CounterY).DefectArr(CounterX).Channel
                            Channel_Y = TankData.Tank.Row(Row).Plates(Plate).Track(CounterY).DefectArr(CounterX).Channel
                            RectSinglePlate.X = Kolumsizar
                            Graph.DrawString(Row + 1, drFont, FontBrush, RectSinglePlate)
                            RectSinglePlate.X = Kolumsizar * 2
                            Graph.DrawString(Plate + 1, drFont, FontBrush, RectSinglePlate)
                            RectSinglePlate.X = Kolumsizar * 3
                            Graph.DrawString(Channel_X, drFont, FontBrush, RectSinglePlate)
                            RectSinglePlate.X = Kolumsizar * 4
                            Graph.DrawString(Channel_Y, drFont, FontBrush, RectSinglePlate)
                            RectSinglePlate.X = Kolumsizar * 5
                            Graph.DrawString(Loss, drFont, FontBrush, RectSinglePlate)
                            RectSinglePlate.Y += TextHeight

                            ' The check runs after the row has been drawn and Y advanced. So a
                            ' page ends once the next row would start at or below
                            ' MarginBounds.Bottom. The saved position lets the next call pick up
                            ' from the defect after this one, which is already on this page.
                            If RectSinglePlate.Y >= e.MarginBounds.Bottom Then
                                DefectCount = CounterX + 1
                                TrackCount = CounterY
                                PlateListMorePages = True
                                Exit Sub
                            End If

                        End If

                    Next
                    ' Only the resumed track starts part-way through its defects.
                    DefectCount = 0
                Next
                ' Both counters are reset here so the Transverse loop starts at its first entry,
                ' because the saved values were indexes into the Track arrays.
                TrackCompleted = True
                DefectCount = 0
                TrackCount = 0
            End If

            PrintX = TankData.Tank.Row(Row).Plates(Plate).Transverse.Length - 1
            ' A resumed page lands here directly, since TrackCompleted is True, and starts at the
            ' saved transverse index and defect.
            For CounterY As Integer = TrackCount To PrintX
                For CounterX As Integer = DefectCount To TankData.Tank.Row(Row).Plates(Plate).Transverse(CounterY).DefectArr.Length - 1

                    Loss = TankData.Tank.Row(Row).Plates(Plate).Transverse(CounterY).DefectArr(CounterX).Loss
                    If Loss > 20 Then
                        Channel_X = TankData.Tank.Row(Row).Plates(Plate).Transverse(CounterY).DefectArr(CounterX).Channel
                        Channel_Y = TankData.Tank.Row(Row).Plates(Plate).Transverse(CounterY).DefectArr(CounterX).Channel

                        RectSinglePlate.X = Kolumsizar
                        ' Transverse rows print the Row column in the bold font, unlike the Track
                        ' rows.
                        Graph.DrawString(Row + 1, drFontBold, FontBrush, RectSinglePlate)
                        RectSinglePlate.X = Kolumsizar * 2
                        Graph.DrawString(Plate + 1, drFont, FontBrush, RectSinglePlate)
                        RectSinglePlate.X = Kolumsizar * 3
                        Graph.DrawString(Channel_X, drFont, FontBrush, RectSinglePlate)
                        RectSinglePlate.X = Kolumsizar * 4
                        Graph.DrawString(Channel_Y, drFont, FontBrush, RectSinglePlate)
                        RectSinglePlate.X = Kolumsizar * 5
                        Graph.DrawString(Loss, drFont, FontBrush, RectSinglePlate)
                        RectSinglePlate.Y += TextHeight

                        ' Same page-end rule as for Track entries; TrackCompleted stays True, so
                        ' the next call comes straight back to this loop.
                        If RectSinglePlate.Y >= e.MarginBounds.Bottom Then
                            DefectCount = CounterX + 1
                            TrackCount = CounterY
                            PlateListMorePages = True
                            Exit Sub
                        End If

                    End If

                Next
                DefectCount = 0
            Next
            ' Both lists are done, so TrackCompleted returns to False ready for the next plate.
            TrackCompleted = False
            AllInfo = True
        End If

        ' Reached only when the whole remaining list fits on this page, so every paging field
        ' returns to its starting value and PlateListMorePages ends False.
        AllInfo = False
        PlateListMorePages = False
        DefectCount = 0
        TrackCount = 0

    End Sub

    ''' <summary>
    ''' Draws the left info panel for the annular at CommonAtt.AnnularIndex. The panel is a frame a
    ''' quarter of the page wide, with the company logo at the top and a legend box at the bottom
    ''' filled by LegendPrint. Between them go the title, tank details, surface filter, track
    ''' settings, thresholds and a list of polygon losses. The operator, track and polygon sections
    ''' each have their own Try, so a failure in one does not stop the others.
    ''' </summary>
    Private Sub AnnularBorder(e As System.Drawing.Printing.PrintPageEventArgs)

        Dim Graph As Drawing.Graphics
        Dim rec As New Rectangle
        Dim drFont As Font
        Dim drFontBold As Font
        Dim drFontHeader As Font
        Graph = e.Graphics

        ' These fonts scale with page height: a height of 1000 gives 250/17 ≈ 14.7, rounded to 15
        ' points. The detail lines use the fixed 8-point drFontHeader instead.
        drFont = New System.Drawing.Font("Arial", Convert.ToInt32(((e.MarginBounds.Size.Height * 0.25) / 17)), FontStyle.Regular)
        drFontBold = New System.Drawing.Font("Arial", Convert.ToInt32(((e.MarginBounds.Size.Height * 0.25) / 17)), FontStyle.Bold)
        drFontHeader = New System.Drawing.Font("Arial", 8, FontStyle.Regular)

        rec.Width = CType(e.MarginBounds.Size.Width * 0.25, Integer)
        rec.Height = e.MarginBounds.Size.Height
        rec.X = 0
        rec.Y = 0

        Graph.DrawRectangle(Pens.Black, rec)

        '#############################################################################################################
        Dim PicRectangle As New Rectangle
        PicRectangle.X = 2
        PicRectangle.Y = 2
        PicRectangle.Width = CType((e.MarginBounds.Size.Width * 0.25) - 4, Integer)
        PicRectangle.Height = CType((e.MarginBounds.Size.Height * 0.1) - 4, Integer)
        ' The logo fills the top tenth of the panel, inset by 2 units on each side.
        Graph.DrawImage(CommonAtt.CompanyLogo, PicRectangle)

        Dim rec2 As New Rectangle
        rec2.Width = CType(e.MarginBounds.Size.Width * 0.25, Integer)
        rec2.Height = CType(e.MarginBounds.Size.Height * 0.2, Integer)
        rec2.X = 0
        ' The legend box takes the bottom fifth of the panel and ends one unit above the frame's
        ' bottom; with a height of 1000 it is 200 high and starts at 799.
        rec2.Y = rec.Bottom - rec2.Height - 1

        '#############################################################################################################
        LegendPrint(Graph, rec2)
        Graph.DrawRectangle(Pens.Black, rec2)

        Dim RectHeader As RectangleF
        RectHeader = Nothing
        RectHeader.X = 0
        RectHeader.Y = PicRectangle.Bottom
        RectHeader.Width = e.MarginBounds.Size.Width * 0.25
        RectHeader.Height = e.MarginBounds.Size.Height * 0.05

        Dim drFormat As New StringFormat
        drFormat.Alignment = StringAlignment.Center

        ' The title size is half the title band height, for example 25 points for a band 50 units
        ' high.
        Dim drFontTitle As Font = New System.Drawing.Font("Arial", RectHeader.Height / 2, FontStyle.Bold)
        Dim sText As String
        ' AnnularIndex is zero-based, so the first annular is titled "Annular 1".
        sText = "Annular " & CommonAtt.AnnularIndex + 1
        Graph.MeasureString(sText, drFontTitle, RectHeader.Width, drFormat)
        Graph.DrawString(sText, drFontTitle, Brushes.Black, RectHeader, drFormat)


        '######################
        Dim RectBody As RectangleF
        RectBody = Nothing

        RectBody.X = 10
        RectBody.Y = RectHeader.Bottom
        RectBody.Width = e.MarginBounds.Size.Width * 0.25
        RectBody.Height = e.MarginBounds.Size.Height - RectHeader.Height - rec2.Height - PicRectangle.Height

        drFormat.Alignment = StringAlignment.Near

        sText = "Tank " & TankData.Tank.TankID
        Graph.DrawString(sText, drFontHeader, Brushes.Black, RectBody.X, RectBody.Y)
        ' Lines advance by drFontBold's height, which scales with the page, while the text itself
        ' is drawn in the 8-point drFontHeader.
        RectBody.Y += drFontBold.Height
        sText = "Date " & TankData.Tank.InspDate
        Graph.DrawString(sText, drFontHeader, Brushes.Black, RectBody.X, RectBody.Y)
        RectBody.Y += drFontBold.Height
        sText = "Location " & TankData.Tank.Location
        Graph.DrawString(sText, drFontHeader, Brushes.Black, RectBody.X, RectBody.Y)
        RectBody.Y += drFontBold.Height
        sText = "Client " & TankData.Tank.Client
        Graph.DrawString(sText, drFontHeader, Brushes.Black, RectBody.X, RectBody.Y)
        RectBody.Y += drFontBold.Height

        Dim RectangleHeader As RectangleF
        Try
            Dim Col As String()
            ' Keeps only the text before the first dash when there is one, so "ABC-7" prints as
            ' "ABC", and a value with no dash prints whole. A Nothing Operator makes Split throw,
            ' and the catch prints "N/A".
            Col = TankData.Tank.Operator.Split("-"c)
            If Col.Length > 1 Then
                sText = Col(0)
            Else
                sText = TankData.Tank.Operator
            End If
        Catch ex As Exception
            sText = "N/A"
        End Try

        sText = "Operator " & sText
        Graph.DrawString(sText, drFontHeader, Brushes.Black, RectBody.X, RectBody.Y)
        RectBody.Y += drFontBold.Height

        sText = TankData.Tank.EquipmentSerial
        sText = "Equipment Serial " & sText
        Graph.DrawString(sText, drFontHeader, Brushes.Black, RectBody.X, RectBody.Y)
        RectBody.Y += drFontBold.Height


        ' Any surface value other than the three known ones prints "?", and the surface line is
        ' drawn in red.
        Select Case CommonAtt.CurrentSurface_3D
            Case SurfaceType.Bottom
                sText = "Showing defects from BOTTOM ONLY"
            Case SurfaceType.Top
                sText = "Showing defects from TOP ONLY"
            Case SurfaceType.Both
                sText = "Showing defects from TOP & BOTTOM"
            Case Else
                sText = "Showing defects from ?"
        End Select
        Graph.DrawString(sText, drFontHeader, Brushes.Red, RectBody.X, RectBody.Y)
        RectBody.Y += drFontBold.Height


        Try
            ' A track count of zero or less, or any exception while reading this annular's entry
            ' (such as an index past the array), prints "No tracks scanned" instead of the five
            ' track settings.
            If TankData.Annular_tracks.Annular(CommonAtt.AnnularIndex).NoOfTracks > 0 Then

                sText = "Number of tracks " & TankData.Annular_tracks.Annular(CommonAtt.AnnularIndex).NoOfTracks
                Graph.DrawString(sText, drFontHeader, Brushes.Black, RectBody.X, RectBody.Y)
                RectBody.Y += drFontBold.Height

                sText = "Start corner " & TankData.Annular_tracks.Annular(CommonAtt.AnnularIndex).StartCorner
                Graph.DrawString(sText, drFontHeader, Brushes.Black, RectBody.X, RectBody.Y)
                RectBody.Y += drFontBold.Height

                sText = "Side offset " & TankData.Annular_tracks.Annular(CommonAtt.AnnularIndex).SideOffset
                Graph.DrawString(sText, drFontHeader, Brushes.Black, RectBody.X, RectBody.Y)
                RectBody.Y += drFontBold.Height

                sText = "Length " & TankData.Annular_tracks.Annular(CommonAtt.AnnularIndex).platelength
                Graph.DrawString(sText, drFontHeader, Brushes.Black, RectBody.X, RectBody.Y)
                RectBody.Y += drFontBold.Height

                sText = "Width " & TankData.Annular_tracks.Annular(CommonAtt.AnnularIndex).plateWidth
                Graph.DrawString(sText, drFontHeader, Brushes.Black, RectBody.X, RectBody.Y)
                RectBody.Y += drFontBold.Height
            Else
                sText = "No tracks scanned"
                Graph.DrawString(sText, drFontHeader, Brushes.Black, RectBody.X, RectBody.Y)
                RectBody.Y += drFontBold.Height
            End If
        Catch ex As Exception
            sText = "No tracks scanned"
            Graph.DrawString(sText, drFontHeader, Brushes.Black, RectBody.X, RectBody.Y)
            RectBody.Y += drFontBold.Height
        End Try

        ' The three thresholds print as stored in CommonAtt, each followed by a percent sign.
        sText = "Lower Threshold: " & CommonAtt.MinLossThreshold & "%"
        Graph.DrawString(sText, drFontHeader, Brushes.Black, RectBody.X, RectBody.Y)
        RectBody.Y += drFontBold.Height
        sText = "Upper Threshold: " & CommonAtt.MaxLossThreshold & "%"
        Graph.DrawString(sText, drFontHeader, Brushes.Black, RectBody.X, RectBody.Y)
        RectBody.Y += drFontBold.Height
        sText = "Import Threshold: " & CommonAtt.importThreshold & "%"
        Graph.DrawString(sText, drFontHeader, Brushes.Black, RectBody.X, RectBody.Y)
        RectBody.Y += drFontBold.Height

        Try
            Dim tank As New TankData()

            drFormat.Alignment = StringAlignment.Near

            Dim MeasureHeight As Single = RectBody.Height / 20

            ' LevelStr has Poly.Length + 1 elements because a VB array bound is the upper index.
            ' LevelTexts has the same size, but its last element stays Nothing because the fill
            ' loop stops one short.
            Dim LevelStr(TankData.Tank.Annular.r(CommonAtt.AnnularIndex).Poly.Length) As String
            Dim LevelTexts(LevelStr.Length - 1) As String
            Dim counter As Integer = 0
            Dim count As Integer = 0

            'Make lable with level 
            For counter = 0 To LevelStr.Length - 1
                LevelStr(counter) = counter
            Next
            For count = 0 To LevelTexts.Length - 2
                LevelTexts(count) = "Loss: " & TankData.Tank.Annular.r(CommonAtt.AnnularIndex).Poly(count).Loss & "%"
            Next

            Dim RectPara As RectangleF
            RectPara = Nothing
            RectPara.Height = MeasureHeight
            RectPara.Width = e.MarginBounds.Size.Width * 0.2
            RectPara.Y = RectBody.Y + drFontBold.Height
            RectPara.X = 0

            Dim measure As SizeF
            measure = Nothing

            RectangleHeader.Width = RectPara.Width
            ' With zero height, RectangleHeader.Bottom equals its Y, so the list starts one bold
            ' line below the last detail line.
            RectangleHeader.Height = 0
            RectangleHeader.X = e.MarginBounds.Size.Width * 0.05
            RectangleHeader.Y = RectPara.Y


            RectangleHeader.Width = e.MarginBounds.Size.Width * 0.2

            RectPara.Y = RectangleHeader.Bottom

            Dim PoligonTypeRec As SizeF
            PoligonTypeRec.Height = RectBody.Height
            PoligonTypeRec.Width = RectPara.Width

            ' The listing starts at index 1, so Poly(0) is not printed: with four polygons the
            ' entries are M - 1 to M - 3, each showing that polygon's loss.
            For counter = 1 To LevelStr.Length - 2
                sText = "M - " & LevelStr(counter) & ": " & LevelTexts(counter)
                measure = Graph.MeasureString(sText, drFontHeader, RectPara.Width, drFormat)

                Graph.DrawString(sText, drFontHeader, Brushes.Black, RectPara.X, RectPara.Y)
                RectPara.X = 0
                RectPara.Y += measure.Height

                'Print ClorClass
                measure = Graph.MeasureString(TankData.Tank.Annular.r(CommonAtt.AnnularIndex).Poly(counter).Type, drFontHeader, PoligonTypeRec)

                RectangleHeader.Y = RectPara.Y
                RectangleHeader.Height = measure.Height
                Graph.DrawString(TankData.Tank.Annular.r(CommonAtt.AnnularIndex).Poly(counter).Type, drFontHeader, Brushes.Black, RectangleHeader)
                RectPara.Y += measure.Height


            Next

        Catch ex As Exception

        End Try

        ' An exception in the polygon list ends the list where it failed but keeps the entries
        ' already drawn, and the page number still prints.
        PrintPageNumber(Graph, e, Printing.Location.Bottom_Right)

    End Sub

    ''' <summary>
    ''' Draws the small logo at the bottom right of the margin area when PrintLogo is True; with
    ''' False the call draws nothing. For a width of 1000 and height of 750, the logo is 120 by 37.5
    ''' at X 830 and Y 712.5, 50 units in from the right edge.
    ''' </summary>
    Private Sub PrintBorder(e As System.Drawing.Printing.PrintPageEventArgs, PrintLogo As Boolean)

        Dim Graph As Drawing.Graphics
        Dim rec As New Rectangle
        Graph = e.Graphics

        rec.Width = e.MarginBounds.Size.Width
        rec.Height = e.MarginBounds.Size.Height
        rec.X = 0
        rec.Y = 0

        '######################
        '####   Logo    #############
        '######################
        If PrintLogo Then

            Dim rectLogo As RectangleF
            rectLogo = Nothing
            rectLogo.Width = e.MarginBounds.Size.Width * 0.12
            rectLogo.Height = e.MarginBounds.Size.Height * 0.05
            rectLogo.X = rec.Width - rectLogo.Width - 50
            rectLogo.Y = rec.Bottom - rectLogo.Height
            Graph.DrawImage(SilverLogo, rectLogo)

        End If

    End Sub

    ''' <summary>
    ''' Prints one plate: DrawPlate.PrintSinglePlate gets the page graphics and a picture box the
    ''' full width and three quarters of the height. PlateBorderInfo then adds the side panel, and
    ''' the page number goes bottom right. Row and Plate are passed on unchanged.
    ''' </summary>
    Private Sub PrintPlate(e As System.Drawing.Printing.PrintPageEventArgs,
                           Row As Integer,
                           Plate As Integer
                           )

        Dim DrawPlate As DrawPlate = New DrawPlate()
        Dim PicBoxDrawPlate As PictureBox = New PictureBox()

        Dim Graph As Drawing.Graphics
        Graph = e.Graphics

        Dim plate_struct As New SinglePlateStruct()

        PicBoxDrawPlate.Width = e.MarginBounds.Size.Width
        PicBoxDrawPlate.Height = CType(e.MarginBounds.Size.Height * 0.75, Integer)


        Dim TempPatchesStatus As Boolean
        ' ShowPatches is swapped for PrintPatchesOnTank only around the drawing call and restored
        ' right after. This makes the printed plate follow the print setting while the shared
        ' ShowPatches value keeps what it held before.
        TempPatchesStatus = CommonAtt.ShowPatches
        CommonAtt.ShowPatches = CommonAtt.PrintPatchesOnTank
        DrawPlate.PrintSinglePlate(Row, Plate, PicBoxDrawPlate, Graph, e)
        CommonAtt.ShowPatches = TempPatchesStatus
        PlateBorderInfo(True, e, Graph, Row, Plate)
        PrintPageNumber(Graph, e, Printing.Location.Bottom_Right)
        ' The temporary picture box is disposed once the plate and the panel are drawn.
        PicBoxDrawPlate.Dispose()
    End Sub

    ''' <summary>
    ''' Prints a vacuum-test plate: the plate area is 70% of the width, DrawPlate gets StartPage as
    ''' 30% of the width, and VacPlateBorderInfo draws the left panel. With a width of 1000 the box
    ''' is 700 wide and StartPage is 300.
    ''' </summary>
    Private Sub PrintVacPlate(e As System.Drawing.Printing.PrintPageEventArgs,
                           Row As Integer,
                           Plate As Integer
                           )

        Dim DrawPlate As DrawPlate = New DrawPlate()
        Dim PicBoxDrawPlate As PictureBox = New PictureBox()
        Dim Graph As Drawing.Graphics

        Graph = e.Graphics

        DocTank.OriginAtMargins = True

        Dim plate_struct As New SinglePlateStruct()

        ' Both shared scroll offsets are zeroed before drawing, so a value left from earlier use
        ' does not carry into this page.
        SinglePlateStruct.PlateCoor.HorScroll = 0
        SinglePlateStruct.PlateCoor.VertScroll = 0

        PicBoxDrawPlate.Width = CType(e.MarginBounds.Size.Width * 0.7, Integer)
        PicBoxDrawPlate.Height = e.MarginBounds.Size.Height
        Dim StartPage As Double = e.MarginBounds.Size.Width * 0.3
        DrawPlate.PrintVacPlate(Row, Plate, PicBoxDrawPlate, Graph, e, StartPage)
        VacPlateBorderInfo(True, e, Graph, Row, Plate)
        PicBoxDrawPlate.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the vacuum plate's left panel: a frame a quarter of the page wide, the logo, a title,
    ''' and a list of the plate's discontinuities with start, end and caption. A symbol legend from
    ''' SymbolVacPrint goes at the bottom, followed by the full page frame, the small logo and the
    ''' page number. Row and Plate are 1-based here, and the array lookups subtract 1.
    ''' </summary>
    Private Sub VacPlateBorderInfo(landscape As Boolean,
                                e As System.Drawing.Printing.PrintPageEventArgs,
                                g As Drawing.Graphics,
                                Row As Integer,
                                Plate As Integer)

        Dim Rectangle As System.Drawing.Rectangle
        Rectangle = Nothing
        Rectangle.Width = CType(e.MarginBounds.Size.Width * 0.25, Integer)
        Rectangle.Height = e.MarginBounds.Size.Height
        Rectangle.X = 0
        Rectangle.Y = 0

        g.DrawRectangle(Pens.Black, Rectangle)

        '#############################################################################################################
        Dim PicRectangle As New Rectangle
        PicRectangle.X = 2
        PicRectangle.Y = 2
        PicRectangle.Width = CType((e.MarginBounds.Size.Width * 0.25) - 4, Integer)
        PicRectangle.Height = CType((e.MarginBounds.Size.Height * 0.1) - 4, Integer)
        g.DrawImage(CommonAtt.CompanyLogo, PicRectangle)

        Dim rec2 As Rectangle
        rec2 = Nothing

        rec2.Width = CType((e.MarginBounds.Size.Width * 0.15) - 1, Integer)
        ' The symbol box runs from three quarters of the height plus the logo height down to the
        ' panel bottom. With a height of 750 the logo box is 71 high, the box height 117.5 rounds
        ' to 118 and Y 632.5 rounds to 632, so it ends exactly at 750.
        rec2.Height = CType(e.MarginBounds.Size.Height - (e.MarginBounds.Size.Height * 0.75) - PicRectangle.Height + 1, Integer)
        rec2.X = 0
        rec2.Y = (e.MarginBounds.Size.Height * 0.75) + PicRectangle.Height - 1
        SymbolVacPrint(g, rec2)

        '############################################################################################################################################
        '###    Plate Weld Results   #################################################################################################
        '############################################################################################################################################
        Dim RectHeader As RectangleF
        RectHeader = Nothing
        RectHeader.X = 0
        RectHeader.Y = PicRectangle.Bottom
        RectHeader.Width = e.MarginBounds.Size.Width * 0.25
        RectHeader.Height = e.MarginBounds.Size.Height * 0.05

        Dim drFormat As New StringFormat
        drFormat.Alignment = StringAlignment.Center

        ' The title font is a quarter of the title band height, for example 9.375 points for a
        ' band 37.5 units high.
        Dim drFontHeader As New Font("Arial", RectHeader.Height / 4, FontStyle.Bold)
        Dim sText As String
        sText = "Plate Weld Results " & vbNewLine & "Row: " & Row & ", Plate: " & Plate
        ' With RowPlateNumbering, the title shows row and plate; otherwise it shows a single
        ' number from RowPlateToNumber. RowPlateCUSTOMText overrides both with a title that
        ' carries no number.
        If TankData.Tank.RowPlateNumbering = True Then
            sText = "Plate weld results " & vbNewLine & "Row: " & Row & ", Plate: " & Plate
        Else
            sText = "Plate weld results " & vbNewLine & ", Plate: " & RowPlateNumberingClass.RowPlateToNumber(Row, Plate)
        End If
        If TankData.Tank.RowPlateCUSTOMText = True Then
            sText = "Plate weld results " & vbNewLine & ", Plate: "
        End If
        g.MeasureString(sText, drFontHeader, RectHeader.Width, drFormat)
        g.DrawString(sText, drFontHeader, Brushes.Black, RectHeader, drFormat)


        '######################
        '####   Plate Weld Data     #############
        '######################

        Dim RectangleHeader As RectangleF
        Try
            Dim tank As New TankData()

            Dim RectBody As RectangleF
            RectBody = Nothing
            RectBody.X = 10
            RectBody.Y = RectHeader.Bottom
            RectBody.Width = e.MarginBounds.Size.Width * 0.25
            RectBody.Height = e.MarginBounds.Size.Height - RectHeader.Height - rec2.Height - PicRectangle.Height

            drFormat.Alignment = StringAlignment.Near

            Dim MeasureHeight As Single = RectBody.Height / 20

            drFontHeader = New Font("Arial", 8, FontStyle.Regular)
            Dim RectPara As RectangleF
            RectPara = Nothing
            RectPara.Height = MeasureHeight
            RectPara.Width = e.MarginBounds.Size.Width * 0.2
            RectPara.Y = RectBody.Top
            RectPara.X = 0

            Dim measure As SizeF
            measure = Nothing

            'Make cut rectangle

            RectangleHeader.Width = RectPara.Width
            ' With zero height, RectangleHeader.Bottom equals its Y, so the first entry starts at
            ' the top of the body.
            RectangleHeader.Height = 0
            RectangleHeader.X = e.MarginBounds.Size.Width * 0.05
            RectangleHeader.Y = RectPara.Y

            RectangleHeader.Width = e.MarginBounds.Size.Width * 0.2

            RectPara.Y = RectangleHeader.Bottom

            Dim PoligonTypeRec As SizeF
            PoligonTypeRec.Height = RectBody.Height
            PoligonTypeRec.Width = RectPara.Width

            Dim MetersStr As String = ""
            Dim ChannelStart As String = ""
            Dim ChannelEnd As String = ""
            ' The loop below stops at Length - 2, so the last Vacuum entry is not listed: with
            ' three entries only "Discontinuity 1" and "Discontinuity 2" print. A missing plate or
            ' Vacuum array throws, and the empty catch leaves the list blank or cut short.
            Dim DiscontinuityText As String
            '#########################################################################################
            '## Write data on first page
            '#########################################################################################
            For Vac As Integer = 0 To TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum.Length - 2 Step +1

                DiscontinuityText = "Discontinuity " & Vac + 1
                measure = g.MeasureString(DiscontinuityText, drFontHeader, RectPara.Width, drFormat)
                g.DrawString(DiscontinuityText, drFontHeader, Brushes.Black, RectPara.X, RectPara.Y)
                RectPara.X = 0
                RectPara.Y += measure.Height

                ' TOP and BOTTOM sides report the X range, and RIGHT and LEFT report the Y range,
                ' the fields VacCaption stores for each side. For any other side, the previous
                ' discontinuity's values are reused, or empty strings on the first one.
                Select Case TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(Vac).Side
                    Case SideType.TOP
                        ChannelStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(Vac).X1
                        ChannelEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(Vac).X2

                    Case SideType.RIGHT
                        ChannelStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(Vac).Y1
                        ChannelEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(Vac).Y2

                    Case SideType.BOTTOM
                        ChannelStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(Vac).X1
                        ChannelEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(Vac).X2

                    Case SideType.LEFT
                        ChannelStart = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(Vac).Y1
                        ChannelEnd = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(Vac).Y2

                End Select

                ' Each entry's range and caption wrap within the column width, and the next entry
                ' moves down by the measured height.
                MetersStr = "Start: " & ChannelStart & "mm, End: " & ChannelEnd & " " & CommonAtt.UnitTxt & vbNewLine & "Caption: " & TankData.Tank.Row(Row - 1).Plates(Plate - 1).Vacuum(Vac).Caption
                measure = g.MeasureString(MetersStr, drFontHeader, PoligonTypeRec)

                RectangleHeader.Y = RectPara.Y
                RectangleHeader.Height = measure.Height
                g.DrawString(MetersStr, drFontHeader, Brushes.Black, RectangleHeader)
                RectPara.Y += measure.Height

            Next

        Catch ex As Exception

        End Try

        ' The same Rectangle is reused at the full margin size to frame the whole page after the
        ' panel.
        Rectangle.Width = e.MarginBounds.Size.Width
        Rectangle.Height = e.MarginBounds.Size.Height
        g.DrawRectangle(Pens.Black, Rectangle)

        '######################
        '####   Logo    #############
        '######################
        Dim rectLogo As RectangleF
        rectLogo = Nothing
        rectLogo.Width = e.MarginBounds.Size.Width * 0.12
        rectLogo.Height = e.MarginBounds.Size.Height * 0.05
        ' Same placement as in PrintBorder: 12% by 5% of the margin area, 50 units in from the
        ' right edge and resting on the bottom.
        rectLogo.X = Rectangle.Width - rectLogo.Width - 50
        rectLogo.Y = Rectangle.Bottom - rectLogo.Height
        g.DrawImage(SilverLogo, rectLogo)

        PrintPageNumber(g, e, Printing.Location.Bottom_Right)
    End Sub


    ''' <summary>
    ''' Gives the plate drawing area for landscape pages: 98% of the width starting 2% in, so it
    ''' ends at the right edge, and the top three quarters of the height. For 1000 by 750 it is X
    ''' 20, width 980 and height 562, since 562.5 rounds to the even 562.
    ''' </summary>
    Function Get_Print_Rectangle_Landscape(e As System.Drawing.Printing.PrintPageEventArgs) As Rectangle

        Dim result As New Rectangle

        result.Width = CType(e.MarginBounds.Size.Width * 0.98, Integer)
        result.Height = CType(e.MarginBounds.Size.Height * 0.75, Integer)
        result.X = CType(e.MarginBounds.Size.Width * 0.02, Integer)
        result.Y = 0

        Return result

    End Function

    ''' <summary>
    ''' Portrait uses the same horizontal span but the full margin height.
    ''' </summary>
    Function Get_Print_Rectangle_Portrait(e As System.Drawing.Printing.PrintPageEventArgs) As Rectangle

        Dim result As New Rectangle

        result.Width = CType(e.MarginBounds.Size.Width * 0.98, Integer)
        result.Height = e.MarginBounds.Size.Height
        result.X = CType(e.MarginBounds.Size.Width * 0.02, Integer)
        result.Y = 0

        Return result

    End Function

End Class
