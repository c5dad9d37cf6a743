' Prints the tank's patch plate summary as a series of pages, one page for each call of
' PrintPatchPlateInfo. Each page has a heading with the tank ID, inspection date and logo, then
' notes on the measuring point and units, then a column header. After that come the patches of
' positive size on each row's plates, then the annular plates' patches, then the total count and
' the material area. When a page fills, the method saves its row, plate, patch or annular position
' in CommonAtt and sets PlateListMorePages, and the next call resumes there with the running
' totals carried over. Finishing the totals, or hitting an error, calls ClearPatchListState so the
' next job starts from the beginning.
Imports System.Drawing.Printing
Imports FloormapVS.Common

Partial Public Class Printing

    ''' <summary>
    ''' Draws one page of the list per call, so calls must come in page order within one job.
    ''' Progress between pages lives in the CommonAtt counters, DrawingPatchPlateList,
    ''' PlateListMorePages and Area_of_patch_plates_required. A page ends in one of two ways. Either
    ''' an Exit Sub runs after the resume position is saved, or the totals are reached and the
    ''' shared state is cleared.
    ''' </summary>
    Private Sub PrintPatchPlateInfo(ByVal es As PrintPageEventArgs, gs As Graphics)
        Try
            ' Margins are in the units of PageSettings.Bounds, which are hundredths of an inch, so
            ' 30 is 0.3 inch.
            Dim LeftMargin As Integer = 30
            Dim TopMargin As Integer = 30
            ' Loop indexes. After each loop they still hold where it stopped, and later steps copy
            ' them into the CommonAtt resume fields.
            Dim RowCount, PlateCount, PatchCount As Integer

            Dim setup As PageSettings = es.PageSettings
            Dim g As Graphics = es.Graphics
            setup.Landscape = False
            g.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed

            ' Using disposes these fonts and brushes on every exit, including the Exit Sub page
            ' breaks deep inside the loops.
            Using Font As New Font("Arial", 9, FontStyle.Regular),
                FontBold As New Font("Arial", 9, FontStyle.Bold),
                FontHeadLineBold As New Font("Arial", 14, FontStyle.Bold),
                SubHead As New Font("Arial", 10, FontStyle.Bold),
                PlateTitle As New Font("Arial", 12, FontStyle.Regular),
                SummaryTotal As New Font("Arial", 12, FontStyle.Bold),
                brush As SolidBrush = New SolidBrush(System.Drawing.Color.Black),
                brush_imp As SolidBrush = New SolidBrush(System.Drawing.Color.Red),
                brush_met As SolidBrush = New SolidBrush(System.Drawing.Color.Blue)

            ' The heading block is 80% of the printable width and 10% of the printable height. On
            ' a Letter page of 850 x 1100 that is 632 x 104.
            Dim rect1 As RectangleF
            rect1 = Nothing
            rect1.Width = (setup.Bounds.Width - LeftMargin * 2) * 0.8
            rect1.Height = (setup.Bounds.Height - TopMargin * 2) * 0.1
            rect1.X = LeftMargin
            rect1.Y = TopMargin

            g.DrawString("Patch plate summary", FontHeadLineBold, brush, rect1)
            ' Both sub-lines step down by the height of the 14 pt heading font rather than their
            ' own 10 pt font, which leaves extra space between the lines.
            rect1.Y = rect1.Y + FontHeadLineBold.Height
            g.DrawString(vbTab & "Tank: " & TankData.Tank.TankID, SubHead, brush, rect1)
            rect1.Y = rect1.Y + FontHeadLineBold.Height
            g.DrawString(vbTab & "Date: " & TankData.Tank.InspDate, SubHead, brush, rect1)

            ' The logo box starts at half the printable width, not offset by LeftMargin. It spans
            ' 40% of that width and 7% of the printable height. On Letter: X 395, width 316,
            ' height 72.8, which is rounded to 73 because Rectangle holds integers.
            Dim PictureBox As Rectangle
            PictureBox.X = (setup.Bounds.Width - LeftMargin * 2) * 0.5
            PictureBox.Y = TopMargin
            PictureBox.Width = (setup.Bounds.Width - LeftMargin * 2) * 0.4
            PictureBox.Height = (setup.Bounds.Height - TopMargin * 2) * 0.07
            ' On the first page of a preview with no tank logo, the user is asked once, and
            ' RunPatchListOnce, set further down, stops later pages asking again. Cancel sets
            ' NoLogo so no later page draws a logo. Yes calls ReportGenerator.setLogo and then
            ' draws CompanyLogo, and No draws CompanyLogo as it is. Whenever a logo is drawn, the
            ' tank's ReportLogo is used if it is set.
            If CommonAtt.PrintPreview Then
                '//////////////////////////////LOGO
                If Not CommonAtt.RunPatchListOnce Then
                    If TankData.Tank.ReportLogo Is Nothing Then
                        Dim Result As String = MsgBox("No Logo selected, Select a custom logo?" + Chr(13) + Chr(10) & "Select cancel for no logo", vbExclamation + vbYesNoCancel + vbDefaultButton2, "")
                        If Result = vbCancel Then
                            CommonAtt.NoLogo = True
                        ElseIf Result = vbYes Then
                            Dim Report As New ReportGenerator
                            Report.setLogo()
                            g.DrawImage(CommonAtt.CompanyLogo, PictureBox)
                            CommonAtt.NoLogo = False
                        ElseIf Result = vbNo Then
                            g.DrawImage(CommonAtt.CompanyLogo, PictureBox)
                            CommonAtt.NoLogo = False
                        End If
                    Else
                        g.DrawImage(TankData.Tank.ReportLogo, PictureBox)
                        CommonAtt.NoLogo = False
                    End If
                ElseIf Not CommonAtt.NoLogo Then
                    If TankData.Tank.ReportLogo Is Nothing Then
                        g.DrawImage(CommonAtt.CompanyLogo, PictureBox)
                    Else
                        g.DrawImage(TankData.Tank.ReportLogo, PictureBox)
                    End If
                End If
                '//////////////////////////////LOGO
            Else
                ' Reached only while PrintPreview is False, which can only be a job's first page,
                ' since the flag is set True below for the rest of the job. No question is asked
                ' here.
                If Not CommonAtt.NoLogo Then

                        If TankData.Tank.ReportLogo Is Nothing Then
                            g.DrawImage(CommonAtt.CompanyLogo, PictureBox)
                        Else
                            g.DrawImage(TankData.Tank.ReportLogo, PictureBox)
                        End If


                End If
            End If

            ' The notes block starts 10 units below the logo box, back at the left margin, with
            ' the same size as the heading block.
            rect1.Width = (setup.Bounds.Width - LeftMargin * 2) * 0.8
            rect1.Height = (setup.Bounds.Height - TopMargin * 2) * 0.1
            rect1.X = LeftMargin
            rect1.Y = PictureBox.Bottom + 10

            ' The note states which point of a patch the X and Y columns measure to. The same flag
            ' shifts the annular X and Y values further down.
            If CommonAtt.MeasurePatchPlateCentre = True Then
                g.DrawString("All X and Y coordinates are taken perpendicular from the plate reference to the CENTRE of the patch plate concerened.", FontBold, brush_imp, rect1)
            Else
                g.DrawString("All X and Y coordinates are taken perpendicular from the plate reference to the TOP-LEFT corner of the patch plate concerened.  See each plate illustration for further details", FontBold, brush_met, rect1)
            End If
            ' The units line sits three bold line heights plus 2 above the foot of the notes
            ' block, below the wrapped note text.
            rect1.Y = rect1.Bottom - FontBold.Height * 3 - 2
            If CommonAtt.ToInches Then
                g.DrawString("IMPERIAL (in).", FontBold, brush_imp, rect1)
            Else
                ' This matches the Math.Ceiling rounding that the metric rows apply to Height and
                ' Width.
                g.DrawString("METRIC (mm),  Height and Width are rounded up to nearest 10 mm", FontBold, brush_imp, rect1)
            End If
            ' From here on, every page of this job takes the preview branch with RunPatchListOnce
            ' set, so no prompt appears again until ClearPatchListState resets both flags.
            CommonAtt.PrintPreview = True
            CommonAtt.RunPatchListOnce = True
            Dim rect2 As RectangleF
            rect2.X = 40 + LeftMargin
            rect2.Y = PictureBox.Bottom + 40 + TopMargin
            rect2.Width = (setup.Bounds.Width - LeftMargin * 2) * 0.9
            rect2.Height = setup.Bounds.Height - TopMargin * 2 - rect1.Bottom

            ' Column layout: the printable width is split into 140 units, and each Loc value is a
            ' column's width in those units. The ten columns take 124 units in all. On Letter, f =
            ' 790 / 140 ≈ 5.64, so the 18-unit Plate Ref. column is about 102 wide.
            Dim tf As Integer = FontBold.Height
            Dim f As Single = (setup.Bounds.Width - LeftMargin * 2) / 140
            Dim Loc1 As Single = 8
            Dim Loc2 As Single = 8
            Dim Loc3 As Single = 18
            Dim Loc4 As Single = 12
            Dim Loc5 As Single = 12
            Dim Loc6 As Single = 12
            Dim Loc7 As Single = 12
            Dim Loc8 As Single = 12
            Dim Loc9 As Single = 14
            Dim Loc10 As Single = 16
            Dim PatchArea As Double = 0
            ' V is reused for each patch: first as the radius percentage, then as the radius in
            ' mm. The Type column still reads it after the units branch.
            Dim V, Long_Wpd, Short_Wpd As Single

            ' The page number is drawn on every page at the top right, before the list.
            PrintPageNumber(g, es, Location.Top_Right)
            '/////////////////////////////////////////// restarts
            If Not DrawingPatchPlateList Then
                rect1.Y = rect1.Y + FontBold.Height * 4
                rect1.X = LeftMargin
                g.DrawString("Annular", FontBold, brush, rect1)
                rect1.X = rect1.X + (f * Loc1)
                g.DrawString(" ", FontBold, brush, rect1)
                rect1.X = rect1.X + (f * Loc2)
                g.DrawString("Plate Ref.", FontBold, brush, rect1)
                rect1.X = rect1.X + (f * Loc3)
                g.DrawString("Patch ID", FontBold, brush, rect1)

                ' The two unit branches of the Annular header draw the same labels.
                If CommonAtt.ToInches = False Then
                    rect1.X = rect1.X + (f * Loc4)
                    g.DrawString("X", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc5)
                    g.DrawString("Y", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc6)
                    g.DrawString("Height", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc7)
                    g.DrawString("Width", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc8)
                    g.DrawString("Rot (deg)", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc9)
                    g.DrawString("Radius", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc10)
                    g.DrawString("Type", FontBold, brush, rect1)
                Else
                    rect1.X = rect1.X + (f * Loc4)
                    g.DrawString("X", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc5)
                    g.DrawString("Y", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc6)
                    g.DrawString("Height", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc7)
                    g.DrawString("Width", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc8)
                    g.DrawString("Rot (deg)", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc9)
                    g.DrawString("Radius", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc10)
                    g.DrawString("Type", FontBold, brush, rect1)
                End If
            Else
                ' Plate-list header. rect1.Bottom is measured from the units line here, so the
                ' header lands one notes-block height below that line, less four bold lines and 2.
                rect1.Y = rect1.Bottom - FontBold.Height * 4 - 2
                rect1.X = LeftMargin
                ' The same first-column choice is repeated in the plate headings and in each row.
                ' Custom numbering wins. Otherwise, since And binds tighter than Or, the second
                ' test with Boolean flags reduces to RowPlateNumbering being False, whatever
                ' RowPlateRasterText holds, and gives one combined plate number. Only with
                ' RowPlateNumbering True are separate Row and Plate columns drawn.
                If TankData.Tank.RowPlateCUSTOMText Then
                    g.DrawString("Plate ID", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc1)
                ElseIf TankData.Tank.RowPlateRasterText And TankData.Tank.RowPlateNumbering = False Or
                       TankData.Tank.RowPlateRasterText = False And TankData.Tank.RowPlateNumbering = False Then
                    g.DrawString("Plate ID", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc1)
                Else
                    g.DrawString("Row", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc1)
                    g.DrawString("Plate", FontBold, brush, rect1)
                End If

                rect1.X = rect1.X + (f * Loc2)
                g.DrawString("Plate Ref.", FontBold, brush, rect1)
                rect1.X = rect1.X + (f * Loc3)
                g.DrawString("Patch ID", FontBold, brush, rect1)

                If CommonAtt.ToInches = False Then
                    rect1.X = rect1.X + (f * Loc4)
                    g.DrawString("X", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc5)
                    g.DrawString("Y", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc6)
                    g.DrawString("Height", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc7)
                    g.DrawString("Width", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc8)
                    g.DrawString("Rot (deg)", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc9)
                    g.DrawString("Radius", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc10)
                    g.DrawString("Type", FontBold, brush, rect1)
                Else
                    ' The imperial plate-list header labels the third measure column Length, but
                    ' the values under it are still each patch's Height.
                    rect1.X = rect1.X + (f * Loc4)
                    g.DrawString("X", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc5)
                    g.DrawString("Y", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc6)
                    g.DrawString("Length", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc7)
                    g.DrawString("Width", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc8)
                    g.DrawString("Rot (deg)", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc9)
                    g.DrawString("Radius", FontBold, brush, rect1)
                    rect1.X = rect1.X + (f * Loc10)
                    g.DrawString("Type", FontBold, brush, rect1)
                End If
            End If

            ' A rule runs across the full page width under the header, and list rows start below
            ' it.
            rect1.Y = rect1.Y + tf
            g.DrawLine(System.Drawing.Pens.Black, 0, rect1.Top, setup.Bounds.Width, rect1.Top)

            ' Last row index. Rows are 0-based in the data and printed 1-based.
            Dim CoursesFor As Integer = TankData.Tank.Row.Length - 1
            ' Used only to get each patch's X and Y distance from its plate datum.
            Dim PatchPlate As New Patch
            Dim Plate_Shape As String
            Dim FromRef_ID As String
            Dim Patches As Integer

            ' When AllInfo is already True on entry, the list and totals are skipped, so only the
            ' heading and column header are drawn before the state is cleared.
            If Not AllInfo Then
                Dim PatchPlateLength As Integer
                ' Resumes at the row and plate saved by the last page break. In a fresh job both
                ' are 0, so listing starts at row 0, plate 0.
                For RowCount = CommonAtt.RowCount To CoursesFor
                    ' Marks the annular section as not yet begun. This is set only while this loop
                    ' runs. Once a break has saved RowCount past the last row, later pages skip
                    ' the loop and keep the annular position.
                    CommonAtt.AnnularCount = -1
                    Patches = TankData.Tank.Row(RowCount).Plates.Length - 1
                    For PlateCount = CommonAtt.PlateCount To Patches
                        ' A failure on one plate is swallowed. Anything already drawn for it
                        ' stays, and the loop moves on to the next plate.
                        Try
                            If Not TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate Is Nothing Then

                                ' PatchPlate slot 0 is never listed for row plates: a plate needs
                                ' at least two slots, the heading counts Length - 1, and the patch
                                ' loop starts at 1.
                                PatchPlateLength = TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate.Length
                                If PatchPlateLength > 1 Then
                                    rect1.X = 0
                                    Dim ListPlateID As String
                                    Dim PlateHeadingDrawn As Boolean = False
                                    If TankData.Tank.RowPlateCUSTOMText Then
                                        ' The heading's patch total is the slot count less one. It
                                        ' includes slots that are skipped below for a zero Height
                                        ' or Width.
                                        ListPlateID = "Plate " & TankData.Tank.Row(RowCount).Plates(PlateCount).CustomNumbering & ",  Total No Of Patches = " & PatchPlateLength - 1
                                    ElseIf TankData.Tank.RowPlateRasterText And TankData.Tank.RowPlateNumbering = False Or
                                           TankData.Tank.RowPlateRasterText = False And TankData.Tank.RowPlateNumbering = False Then
                                        ListPlateID = "Plate " & RowPlateNumberingClass.RowPlateToNumber(RowCount + 1, PlateCount + 1) & ",  Total No Of Patches = " & PatchPlateLength - 1
                                    Else
                                        ListPlateID = "Row " & RowCount + 1 & " Plate " & PlateCount + 1 & ",  Total No Of Patches = " & PatchPlateLength - 1
                                    End If
                                    ' CommonAtt.PatchCount holds the last patch printed, so + 1
                                    ' resumes at the next one. A fresh plate has 0 there and
                                    ' starts at slot 1.
                                    For PatchCount = CommonAtt.PatchCount + 1 To PatchPlateLength - 1
                                        ' Patches without a positive Height and Width are not
                                        ' printed, counted or added to the area.
                                        If (TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Height > 0 And
                                                TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Width > 0) Then
                                            ' The plate heading is drawn before the first patch
                                            ' listed for the plate on each page.
                                            If Not PlateHeadingDrawn Then
                                                rect1.Y = rect1.Y + (tf * 2)
                                                g.DrawString(ListPlateID, PlateTitle, brush, rect1)
                                                rect1.Y = rect1.Y + (tf * 0.5)
                                                PlateHeadingDrawn = True
                                            End If

                                            ' Counts only the patches actually printed, across all
                                            ' pages of the job, for the final total.
                                            CommonAtt.TotalNoOfPatches += 1

                                            rect1.Y = rect1.Y + tf
                                            rect1.X = LeftMargin
                                            If TankData.Tank.RowPlateCUSTOMText Then
                                                g.DrawString(TankData.Tank.Row(RowCount).Plates(PlateCount).CustomNumbering, Font, brush, rect1)
                                                rect1.X = rect1.X + (f * Loc1)
                                            ElseIf TankData.Tank.RowPlateRasterText And TankData.Tank.RowPlateNumbering = False Or
                                           TankData.Tank.RowPlateRasterText = False And TankData.Tank.RowPlateNumbering = False Then
                                                g.DrawString(RowPlateNumberingClass.RowPlateToNumber(RowCount + 1, PlateCount + 1), Font, brush, rect1)
                                                rect1.X = rect1.X + (f * Loc1)
                                            Else
                                                g.DrawString(RowCount + 1, Font, brush, rect1)
                                                rect1.X = rect1.X + (f * Loc1)
                                                g.DrawString(PlateCount + 1, Font, brush, rect1)
                                            End If

                                            rect1.X = rect1.X + (f * Loc2)
                                            ' TankDatum is a two-letter corner code. RefDatum
                                            ' keeps the code for the distance calls, while
                                            ' FromRef_ID is turned into words for display. Any
                                            ' other code is printed as it stands.
                                            FromRef_ID = TankData.Tank.Row(RowCount).Plates(PlateCount).TankDatum
                                            Dim RefDatum As String = FromRef_ID
                                            Select Case FromRef_ID
                                                Case "BR"
                                                    FromRef_ID = "Bottom-Right"
                                                Case "BL"
                                                    FromRef_ID = "Bottom-Left"
                                                Case "TL"
                                                    FromRef_ID = "Top-Left"
                                                Case "TR"
                                                    FromRef_ID = "Top-Right"
                                            End Select
                                            g.DrawString(FromRef_ID, Font, brush, rect1)
                                            rect1.X = rect1.X + (f * Loc3)

                                            ' The Patch ID is row/plate/patch, with row and plate
                                            ' made 1-based. PatchCount already is 1-based because
                                            ' slot 0 is skipped. For example, row 0, plate 4, slot
                                            ' 2 prints 1/5/2.
                                            g.DrawString(RowCount + 1 & "/" & PlateCount + 1 & "/" & PatchCount, Font, brush, rect1)
                                            Dim X_REF_DIM As Double = PatchPlate.DistanceFromRefX(RowCount, PlateCount, PatchCount, RefDatum)
                                            Dim Y_REF_DIM As Double = PatchPlate.DistanceFromRefY(RowCount, PlateCount, PatchCount, RefDatum)
                                            ' Metric row: X and Y are rounded to whole mm, Height
                                            ' and Width are rounded up to the next 10 mm (405
                                            ' becomes 410), and rotation is rounded to whole
                                            ' degrees. Math.Round rounds halves to even by
                                            ' default, so 2.5 prints 2.
                                            If CommonAtt.ToInches = False Then
                                                rect1.X = rect1.X + (f * Loc4)
                                                g.DrawString(Math.Round(X_REF_DIM, 0), Font, brush, rect1)
                                                rect1.X = rect1.X + (f * Loc5)
                                                g.DrawString(Math.Round(Y_REF_DIM, 0), Font, brush, rect1)
                                                rect1.X = rect1.X + (f * Loc6)
                                                g.DrawString(Math.Ceiling(TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Height / 10) * 10, Font, brush, rect1)
                                                rect1.X = rect1.X + (f * Loc7)
                                                g.DrawString(Math.Ceiling(TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Width / 10) * 10, Font, brush, rect1)
                                                rect1.X = rect1.X + (f * Loc8)
                                                g.DrawString(Math.Round(Math.Round(TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Rotaton, 0), 0), Font, brush, rect1)
                                                rect1.X = rect1.X + (f * Loc9)
                                                ' Short_Wpd is the shorter side, used for the
                                                ' radius, and Long_Wpd is the longer side, used by
                                                ' the Circle test. Equal sides go to the Else
                                                ' branch, which yields the same two values.
                                                If TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Width < TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Height Then
                                                    Short_Wpd = TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Width
                                                    Long_Wpd = TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Height
                                                Else
                                                    Short_Wpd = TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Height
                                                    Long_Wpd = TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Width
                                                End If

                                                ' Comment holds the corner radius as a number in
                                                ' hundredths of a percent of half the shorter side.
                                                ' Values under 500 give a radius of 0. For example,
                                                ' Comment 5000 on a 400 x 600 patch gives V = 50,
                                                ' then 0.5 * 200 = 100 mm. If Comment is not a
                                                ' whole number, it is taken as 0.
                                                V = CommentToInt32(TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Comment) / 100
                                                If V < 5 Then
                                                    V = 0
                                                End If
                                                V = (V / 100) * (Short_Wpd / 2)

                                                ' Rounding V/10 to one decimal and scaling back
                                                ' gives a whole-mm radius: 123.46 becomes 12.3 and
                                                ' prints 123.
                                                g.DrawString(Math.Round(Math.Round(V / 10, 1) * 10, 0), Font, brush, rect1)
                                                ' The area adds the raw Height x Width in mm², not
                                                ' the rounded-up sizes. A 405 x 600 patch adds
                                                ' 243000.
                                                Area_of_patch_plates_required = Area_of_patch_plates_required + (TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Height * TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Width)

                                            Else
                                                ' Imperial row: distances and sizes go through
                                                ' MMtoInch and are shown to two decimals. Height and
                                                ' Width are not rounded up here.
                                                rect1.X = rect1.X + (f * Loc4)
                                                g.DrawString(Math.Round(Forms.FormParent.MMtoInch(X_REF_DIM), 2), Font, brush, rect1)
                                                rect1.X = rect1.X + (f * Loc5)
                                                g.DrawString(Math.Round(Forms.FormParent.MMtoInch(Y_REF_DIM), 2), Font, brush, rect1)
                                                rect1.X = rect1.X + (f * Loc6)
                                                g.DrawString(Math.Round(Forms.FormParent.MMtoInch(TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Height), 2), Font, brush, rect1)
                                                rect1.X = rect1.X + (f * Loc7)
                                                g.DrawString(Math.Round(Forms.FormParent.MMtoInch(TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Width), 2), Font, brush, rect1)
                                                rect1.X = rect1.X + (f * Loc8)
                                                g.DrawString(Math.Round(Math.Round(TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Rotaton, 0), 0), Font, brush, rect1)
                                                rect1.X = rect1.X + (f * Loc9)

                                                If TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Width < TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Height Then
                                                    Short_Wpd = TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Width
                                                    Long_Wpd = TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Height
                                                Else
                                                    Short_Wpd = TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Height
                                                    Long_Wpd = TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Width
                                                End If

                                                ' The same radius percentage rule as the metric
                                                ' branch applies. V stays in mm, so the Type test
                                                ' below works in mm in both branches.
                                                V = CommentToInt32(TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Comment) / 100
                                                If V < 5 Then
                                                    V = 0
                                                End If
                                                V = (V / 100) * (Short_Wpd / 2)
                                                ' The mm radius is divided by 10 before conversion,
                                                ' and the two-decimal result is multiplied by 10, so
                                                ' the printed figure has at most one decimal place.
                                                g.DrawString(Math.Round(Math.Round(Forms.FormParent.MMtoInch(V / 10), 2) * 10, 2), Font, brush, rect1)

                                                ' The imperial area is summed in square inches from
                                                ' the converted sides, and the total below is shown
                                                ' in square inches without further conversion.
                                                PatchArea = Forms.FormParent.MMtoInch(TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Height) *
                                                    Forms.FormParent.MMtoInch(TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).Width)

                                                Area_of_patch_plates_required = Area_of_patch_plates_required + PatchArea

                                            End If
                                            rect1.X = rect1.X + (f * Loc10)
                                            ' A Circle patch's type depends on its radius V in mm.
                                            ' Above 10 mm, a V beyond 85% of half the longer side
                                            ' prints Circle, otherwise Ellipse. Comment 10000 on
                                            ' 500 x 500 gives V = 250 > 212.5, so Circle. On 400 x
                                            ' 600 it gives V = 200, not above 255, so Ellipse.
                                            ' Other shapes print their PatchShape name.
                                            If TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).PatchShape = Patch.PatchShape.Circle Then
                                                If V > 10 Then
                                                    If V > (0.85 * (Long_Wpd / 2)) Then
                                                        g.DrawString("Circle", FontBold, brush, rect1)
                                                    Else
                                                        g.DrawString("Ellipse", FontBold, brush, rect1)
                                                    End If
                                                Else
                                                    g.DrawString([Enum].GetName(GetType(Patch.PatchShape), TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).PatchShape), FontBold, brush, rect1)
                                                End If
                                            Else
                                                g.DrawString([Enum].GetName(GetType(Patch.PatchShape), TankData.Tank.Row(RowCount).Plates(PlateCount).PatchPlate(PatchCount).PatchShape), FontBold, brush, rect1)
                                            End If

                                            rect2.Y = rect2.Y + tf
                                            rect1.Y = rect1.Y + tf
                                            ' The page breaks once fewer than eight lines remain
                                            ' above the bottom bound less two margins. On Letter
                                            ' the limit is 1100 - 60 = 1040, so with a 15-unit
                                            ' line the break comes once Y reaches 920. The saved
                                            ' PatchCount is the row just printed.
                                            If rect1.Y + (tf * 8) >= setup.Bounds.Bottom - (2 * TopMargin) Then
                                                CommonAtt.RowCount = RowCount
                                                CommonAtt.PlateCount = PlateCount
                                                CommonAtt.PatchCount = PatchCount
                                                PlateListMorePages = True
                                                Exit Sub
                                            End If
                                        End If
                                    Next
                                    ' The fit is also checked after each plate, because the
                                    ' heading and rows push Y down. PatchCount here is one past
                                    ' the last slot, so on resume this plate's loop is empty and
                                    ' nothing more prints for it. Listing goes on with the next
                                    ' plate.
                                    If rect1.Y + (tf * 8) >= setup.Bounds.Bottom - (2 * TopMargin) Then
                                        CommonAtt.RowCount = RowCount
                                        CommonAtt.PlateCount = PlateCount
                                        CommonAtt.PatchCount = PatchCount
                                        PlateListMorePages = True
                                        Exit Sub
                                    End If
                                    ' The next plate starts again at slot 1.
                                    CommonAtt.PatchCount = 0
                                End If
                            End If
                            PatchCount = 0
                        Catch ex As Exception

                        End Try
                    Next
                    ' Later rows start at plate 0, and only the resumed row starts partway
                    ' through.
                    CommonAtt.PlateCount = 0
                    PlateCount = 0
                Next
                '/////////////////////////////////////////////////////////////////////////////////annular patches
                If TankData.Tank.Annular.NoOfPlates >= 3 And CommonAtt.AppruancesCheck Then

                    ' Annular patches are listed only when there are at least three annular plates
                    ' and AppruancesCheck is set. After the row loop, AnnularCount is still -1, so
                    ' the page ends here and the annular list starts on a fresh page. AnnularCount
                    ' becomes 0 and DrawingPatchPlateList False, so that page gets the Annular
                    ' header. The saved row index is past the last row, so that page skips the row
                    ' loop.
                    If CommonAtt.AnnularCount < 0 Then
                        CommonAtt.RowCount = RowCount
                        CommonAtt.PlateCount = PlateCount
                        CommonAtt.PatchCount = PatchCount
                        CommonAtt.AnnularCount += 1
                        DrawingPatchPlateList = False
                        PlateListMorePages = True
                        Exit Sub
                    End If
                    ' Errors anywhere in the annular section are swallowed, and the totals are
                    ' still drawn below.
                    Try
                        If Not AnnularPatch.AnnularPatches.Annular_Patch Is Nothing Then
                            Patches = AnnularPatch.AnnularPatches.Annular_Patch.Length - 1
                            rect1.X = LeftMargin
                            ' Resumes at the annular plate saved by the last annular break. On the
                            ' first annular page this is 0.
                            For PlateCount = CommonAtt.AnnularCount To Patches
                                Try
                                    ' Unlike row plates, annular slot 0 can be listed, so a single
                                    ' slot is enough. The heading still counts Length - 1.
                                    PatchPlateLength = AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate.Length
                                    If PatchPlateLength > 0 Then
                                        rect1.X = 0
                                        Dim ListPlateID As String = "Total No Of Patches on Annular " & PlateCount + 1 & " = " & PatchPlateLength - 1
                                        Dim PlateHeadingDrawn As Boolean = False
                                        ' On a fresh start AnnularPatchCount is 0, so slot 0 is
                                        ' listed if its Height and Width are positive. The heading
                                        ' is drawn before the first patch listed on each page.
                                        For PatchCount = CommonAtt.AnnularPatchCount To PatchPlateLength - 1
                                            If (AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Height > 0 And
                                                    AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Width > 0) Then
                                                If Not PlateHeadingDrawn Then
                                                    rect1.Y = rect1.Y + (tf * 2)
                                                    g.DrawString(ListPlateID, PlateTitle, brush, rect1)
                                                    rect1.Y = rect1.Y + (tf * 0.5)
                                                    PlateHeadingDrawn = True
                                                End If

                                                CommonAtt.TotalNoOfPatches += 1

                                                rect1.Y = rect1.Y + tf
                                                rect1.X = LeftMargin
                                                ' The first column holds the 1-based annular plate
                                                ' number. The second column stays blank, and the
                                                ' corner name goes in the Plate Ref. column.
                                                g.DrawString(PlateCount + 1, Font, brush, rect1)
                                                rect1.X = rect1.X + (f * Loc1)

                                                ' StartCorner 2 is shown as Bottom-Left and every
                                                ' other value as Bottom-Right.
                                                If TankData.Annular_tracks.Annular(PlateCount).StartCorner = 2 Then
                                                    Plate_Shape = "Bottom-Left"
                                                Else
                                                    Plate_Shape = "Bottom-Right"
                                                End If
                                                rect1.X = rect1.X + (f * Loc2)
                                                g.DrawString(Plate_Shape, Font, brush, rect1)

                                                ' Y is the stored Y plus the patch Height. X is used
                                                ' as stored from a Bottom-Left start, and otherwise
                                                ' from the plate's other end (platelength - X).
                                                ' Measuring to the centre moves X by half the Width
                                                ' and Y back by half the Height. For example,
                                                ' platelength 3000, X 500, Width 400 from
                                                ' Bottom-Right gives 2500, or 2300 to the centre. Y
                                                ' 100 with Height 200 gives 300, or 200.
                                                Dim X_REF_DIM As Double = AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).X
                                                Dim Y_REF_DIM As Double = AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Y +
                                                    AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Height
                                                If TankData.Annular_tracks.Annular(PlateCount).StartCorner = 2 Then
                                                    If CommonAtt.MeasurePatchPlateCentre Then
                                                        X_REF_DIM += AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Width / 2
                                                    End If
                                                Else
                                                    X_REF_DIM = TankData.Annular_tracks.Annular(PlateCount).platelength - X_REF_DIM
                                                    If CommonAtt.MeasurePatchPlateCentre Then
                                                        X_REF_DIM -= AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Width / 2
                                                    End If
                                                End If
                                                If CommonAtt.MeasurePatchPlateCentre Then
                                                    Y_REF_DIM -= AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Height / 2
                                                End If
                                                rect1.X = rect1.X + (f * Loc3)

                                                ' The annular Patch ID is just the 0-based slot
                                                ' index.
                                                g.DrawString(PatchCount, Font, brush, rect1)
                                                ' The metric annular row uses the same rounding as
                                                ' row plates, but its radius has no cutoff below 5%.
                                                If CommonAtt.ToInches = False Then
                                                    rect1.X = rect1.X + (f * Loc4)
                                                    g.DrawString(Math.Round(X_REF_DIM, 0), Font, brush, rect1)
                                                    rect1.X = rect1.X + (f * Loc5)
                                                    g.DrawString(Math.Round(Y_REF_DIM, 0), Font, brush, rect1)
                                                    rect1.X = rect1.X + (f * Loc6)
                                                    ' Rounded up to the next 10 mm, as the units note
                                                    ' says. For example, 1234 becomes 1240,
                                                    ' and 125 becomes 130.
                                                    g.DrawString(Math.Ceiling(AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Height / 10) * 10, Font, brush, rect1)
                                                    rect1.X = rect1.X + (f * Loc7)
                                                    g.DrawString(Math.Ceiling(AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Width / 10) * 10, Font, brush, rect1)
                                                    rect1.X = rect1.X + (f * Loc8)
                                                    g.DrawString(Math.Round(Math.Round(AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Rotaton, 0), 0), Font, brush, rect1)
                                                    rect1.X = rect1.X + (f * Loc9)

                                                    If AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Width < AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Height Then
                                                        Short_Wpd = AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Width
                                                    Else
                                                        Short_Wpd = AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Height
                                                    End If

                                                    ' The radius is Comment / 10000 of half the shorter
                                                    ' side. Comment 5000 on a 300 x 800 patch gives 0.5
                                                    ' x 150 = 75 mm.
                                                    V = CommentToInt32(AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Comment) / 100
                                                    V = (V / 100) * (Short_Wpd / 2)
                                                    g.DrawString(Math.Round(Math.Round(V / 10, 1) * 10, 0), Font, brush, rect1)
                                                    ' The annular metric area is summed in mm², the same
                                                    ' as the row plates.
                                                    Area_of_patch_plates_required = Area_of_patch_plates_required + (AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Height * AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Width)

                                                Else
                                                    ' The imperial annular row converts X, Y and the
                                                    ' sizes to inches at two decimals, the same as the
                                                    ' row plates.
                                                    rect1.X = rect1.X + (f * Loc4)
                                                    g.DrawString(Math.Round(Forms.FormParent.MMtoInch(X_REF_DIM), 2), Font, brush, rect1)
                                                    rect1.X = rect1.X + (f * Loc5)
                                                    g.DrawString(Math.Round(Forms.FormParent.MMtoInch(Y_REF_DIM), 2), Font, brush, rect1)
                                                    rect1.X = rect1.X + (f * Loc6)
                                                    g.DrawString(Math.Round(Forms.FormParent.MMtoInch(AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Height), 2), Font, brush, rect1)
                                                    rect1.X = rect1.X + (f * Loc7)
                                                    g.DrawString(Math.Round(Forms.FormParent.MMtoInch(AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Width), 2), Font, brush, rect1)
                                                    rect1.X = rect1.X + (f * Loc8)
                                                    g.DrawString(Math.Round(Math.Round(AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Rotaton, 0), 0), Font, brush, rect1)
                                                    rect1.X = rect1.X + (f * Loc9)

                                                    If AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Width < AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Height Then
                                                        Short_Wpd = AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Width
                                                    Else
                                                        Short_Wpd = AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Height
                                                    End If

                                                    ' Here Comment is divided by a further 10, so the
                                                    ' same Comment gives a tenth of the metric V.
                                                    ' Comment 5000 with a 300 shorter side gives V =
                                                    ' 7.5. Values of 0.02 mm or less show as 0, and the
                                                    ' converted value is scaled by 10 and rounded to
                                                    ' CommonAtt.dp places.
                                                    V = CommentToInt32(AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Comment) / 10 / 100
                                                    V = (V / 100) * (Short_Wpd / 2)
                                                    If V <= 0.02 Then
                                                        V = 0
                                                    End If
                                                    g.DrawString(Math.Round(Forms.FormParent.MMtoInch(V) * 10, CommonAtt.dp), Font, brush, rect1)
                                                    PatchArea = Forms.FormParent.MMtoInch(AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Height) *
                                                        Forms.FormParent.MMtoInch(AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).Width)

                                                    Area_of_patch_plates_required = Area_of_patch_plates_required + PatchArea
                                                End If
                                                ' Annular rows always print the PatchShape name,
                                                ' with no Circle or Ellipse test.
                                                rect1.X = rect1.X + (f * Loc10)
                                                g.DrawString([Enum].GetName(GetType(Patch.PatchShape),
                                                             AnnularPatch.AnnularPatches.Annular_Patch(PlateCount).PatchPlate(PatchCount).PatchShape), FontBold, brush, rect1)

                                                rect2.Y = rect2.Y + tf
                                                rect1.Y = rect1.Y + tf
                                                ' The annular resume rule differs from row plates.
                                                ' AnnularPatchCount stores the next slot, PatchCount
                                                ' + 1, and the loop resumes at it without adding 1.
                                                If rect1.Y + (tf * 8) >= setup.Bounds.Bottom - (2 * TopMargin) Then
                                                    CommonAtt.AnnularCount = PlateCount
                                                    CommonAtt.AnnularPatchCount = PatchCount + 1
                                                    PlateListMorePages = True
                                                    Exit Sub
                                                End If
                                            End If
                                        Next
                                        ' A blank line separates annular plates, and the fit test
                                        ' runs again. A break here saves a slot past the end, so
                                        ' on resume this plate prints nothing more.
                                        rect1.Y = rect1.Y + tf
                                        rect2.Y = rect2.Y + tf
                                        If rect1.Y + (tf * 8) >= setup.Bounds.Bottom - (2 * TopMargin) Then
                                            CommonAtt.AnnularCount = PlateCount
                                            CommonAtt.AnnularPatchCount = PatchCount + 1
                                            PlateListMorePages = True
                                            Exit Sub
                                        End If

                                        PatchCount = 0
                                        rect1.X = LeftMargin
                                        ' The next annular plate starts at slot 0.
                                        CommonAtt.AnnularPatchCount = 0
                                        CommonAtt.PatchCount = 0
                                    End If
                                    PatchCount = 0
                                Catch ex As Exception

                                End Try

                            Next


                        End If
                    Catch ex As Exception

                    End Try
                End If
                ' When the annular loop ran to its end, PlateCount is one past the last annular
                ' plate, so a later page that returns for the totals finds that loop empty. When
                ' the section was skipped, PlateCount is still 0 from the row loop.
                CommonAtt.AnnularCount = PlateCount
                CommonAtt.AnnularPatchCount = PatchCount

                CommonAtt.PlateCount = 0
                PlateCount = 0
                ' From here on, pages use the plate-list header again, including a page that holds
                ' only the totals.
                DrawingPatchPlateList = True
                rect1.Y = rect1.Y + tf
                rect1.Y = rect1.Y + tf
                rect2.Y = rect2.Y + tf
                rect2.Y = rect2.Y + tf
                ' The totals need four lines above one bottom margin, a looser test than the
                ' list's eight lines and two margins. If they don't fit, the page ends, and the
                ' next page finds both loops empty and prints just the header and totals.
                If rect1.Y + (tf * 4) >= setup.Bounds.Bottom - (TopMargin) Then
                    CommonAtt.RowCount = RowCount
                    CommonAtt.PlateCount = PlateCount
                    CommonAtt.PatchCount = PatchCount
                    DrawingPatchPlateList = True
                    PlateListMorePages = True
                    Exit Sub
                End If
                rect1.X = LeftMargin
                ' TotalNoOfPatches is the number of rows printed on all pages of this job, not the
                ' sum of the headings' slot counts.
                Dim MSG As String = "Total No Of Patches for Tank " & TankData.Tank.TankID & " = " & CommonAtt.TotalNoOfPatches
                g.DrawString(MSG, SummaryTotal, brush, rect1)

                rect1.Y = rect1.Y + tf
                rect1.Y = rect1.Y + tf
                If Not CommonAtt.ToInches Then
                    ' The metric area is summed in mm² and divided by 1,000,000 for m². One 400 x
                    ' 600 patch gives 240000 mm², shown as 0.24.
                    Dim MSG_SUM As String = "Total area of patch material required for Tank " & TankData.Tank.TankID & " = " & Math.Round(Math.Round(Area_of_patch_plates_required, 2) / 1000000, 2) & " meters squared"
                    g.DrawString(MSG_SUM, SummaryTotal, brush, rect1)
                Else
                    ' The imperial total is rounded to two decimals with no change of unit.
                    Dim MSG_SUM As String = "Total area of patch material required for Tank " & TankData.Tank.TankID & " = " & Math.Round(Area_of_patch_plates_required, 2) & " square inches"
                    g.DrawString(MSG_SUM, SummaryTotal, brush, rect1)
                End If
                CommonAtt.PatchCount = 0

                rect1.Y = rect1.Y + tf
                rect2.Y = rect2.Y + tf

                AllInfo = True
                RowCount = 0
                CommonAtt.RowCount = 0
            End If
            ' -----------------------------------------------------------
            ClearPatchListState()
            ' The ClearPatchListState call above runs only when no page break exited earlier, so
            ' the list and totals are complete and PlateListMorePages is now False.
            PatchCount = 0
            PlateCount = 0
            RowCount = 0
            End Using
        Catch ex As Exception
            ' Any exception not caught inside the loops stops the print job at this page, and the
            ' listing state is cleared so the next print starts from the beginning.
            es.HasMorePages = False
            ClearPatchListState()
            ' AnnularPatchCount is not among the fields that ClearPatchListState resets, so the
            ' error path clears it as well.
            CommonAtt.AnnularPatchCount = 0
            ' The exception message is shown only after paging has been stopped and the state
            ' cleared.
            MsgBox(ex.Message, vbExclamation, "")
        End Try
    End Sub

    ''' <summary>
    ''' The listing state both ends of a patch list (its last page or an error) clear, so the next
    ''' print starts from the beginning.
    ''' </summary>
    Private Sub ClearPatchListState()
        ' With AllInfo False, the next job lists patches again instead of skipping straight to
        ' clearing.
        AllInfo = False
        PlateListMorePages = False
        CommonAtt.TotalNoOfPatches = 0
        ' Clearing both flags lets the logo prompt appear again on the first page of the next
        ' preview.
        CommonAtt.RunPatchListOnce = False
        CommonAtt.PrintPreview = False
        CommonAtt.PatchCount = 0
        CommonAtt.PlateCount = 0
        CommonAtt.RowCount = 0
        ' The next job's first page gets the plate-list header rather than the Annular one.
        DrawingPatchPlateList = True
    End Sub

    ''' <summary>
    ''' Turns a patch Comment into the whole number that the radius formulas use. Integer.TryParse
    ''' accepts an optional sign and surrounding spaces. Anything else, such as Nothing, "12.5",
    ''' "1,000" or a value beyond Integer range, gives 0, which makes the radius 0.
    ''' </summary>
    Private Shared Function CommentToInt32(ByVal Comment As String) As Integer
        Dim Value As Integer
        If Not Integer.TryParse(Comment, Value) Then
            Value = 0
        End If
        Return Value
    End Function

End Class
