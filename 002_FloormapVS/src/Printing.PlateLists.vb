' Prints the plate summary lists for a tank inspection: an annular plate summary and a row-by-row
' plate summary, each a table of minimum and maximum discontinuity percent with a colour severity
' box. Each PrintPage handler calls a list renderer. The renderer draws the title, logo, colour
' legend and column headings, then resumes the table at the shared cursor held in
' CommonAtt.RowCount and CommonAtt.PlateCount. When fewer than five rows of space remain, it saves
' the cursor, sets PlateListMorePages and returns; the handler turns that flag into HasMorePages.
' The last page prints the total line and resets the cursor, the logo-prompt flags (PrintPreview,
' RunPatchListOnce) and the other shared counters, so the next print or preview starts at the
' first plate. The BeginPrint handlers zero the counters before the first page.
Imports FloormapVS.Common
Imports FloormapVS.Common.Enumerations
Imports System.Drawing.Printing
Imports System.Drawing.Printing.PrintPageEventArgs
Imports System.Drawing.Printing.PaperSize
Imports FloormapVS.clsPrintFont
Imports System.Runtime.InteropServices
Imports System.Math
Imports SW = MilaBex

Partial Public Class Printing

#Region "Attributes"

#End Region

#Region "Automation"


#End Region

#Region "Methods"

    ''' <summary>
    ''' PrintPage handler for the patch plate document. PrintPatchPlateInfo draws the page, then the
    ''' shared PlateListMorePages flag decides whether another PrintPage event follows.
    ''' </summary>
    Private Sub DocPatchPlate_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles DocPatchPlate.PrintPage
        ' With OriginAtMargins False, Graphics coordinates start at the printable area's corner
        ' rather than at the margins, so the margin change below does not shift the layout.
        DocPatchPlate.OriginAtMargins = False
        ' Margins of 1/100 inch all round. Mono takes the margins off PageSettings.Bounds, which
        ' the list is laid out in, so margins measured from the page edges would leave no room.
        e.PageSettings.Margins = New System.Drawing.Printing.Margins(1, 1, 1, 1)
        PrintPatchPlateInfo(e, e.Graphics)
        ' HasMorePages copies the flag as it was left by the drawing call; this handler does not
        ' clear the flag itself.
        If PlateListMorePages Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If
    End Sub

    ''' <summary>
    ''' Runs once before the first patch plate page. It zeroes the area total, the annular counters
    ''' and the shared row and plate cursor so that the first page starts at the beginning of the
    ''' list.
    ''' </summary>
    Private Sub DocPatchPlate_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles DocPatchPlate.BeginPrint
        DocPatchPlate.OriginAtMargins = False
        DocPatchPlate.DocumentName = "Patch Plate List"

        Area_of_patch_plates_required = 0
        AnnularCount = 0
        AnnularPatchCount = 0
        CommonAtt.PlateCount = 0
        CommonAtt.RowCount = 0
        DrawingPatchPlateList = True

    End Sub

    ''' <summary>
    ''' Sets the single-plate document to landscape before printing and starts TempPlate from the
    ''' current PlateCoor.
    ''' </summary>
    Private Sub DocPlate_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles DocPlate.BeginPrint
        DocPlate.DefaultPageSettings.Landscape = True
        SinglePlateStruct.TempPlate = SinglePlateStruct.PlateCoor
    End Sub

    ''' <summary>
    ''' Leaves each page's settings as they are; page orientation comes from the default settings
    ''' set in BeginPrint.
    ''' </summary>
    Private Sub DocPlate_QueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs) Handles DocPlate.QueryPageSettings
    End Sub


    ''' <summary>
    ''' Draws one page of the annular plate summary. It lists only annular plates with a recorded
    ''' discontinuity, starting at CommonAtt.PlateCount. It either stops early with the cursor saved
    ''' and PlateListMorePages True, or finishes with the total line and a full reset of the shared
    ''' state.
    ''' </summary>
    Private Sub PrintAnnularPlateList(ByVal e As PrintPageEventArgs)
        Try
            ' The page-break tests compare the next row position with the bottom of the page
            ' bounds, not with the bottom margin.
            Dim PageHeight As Integer = e.PageSettings.Bounds.Bottom

            Dim coloredbrush As SolidBrush = New SolidBrush(Color.Black)
            ' Zeroed on every page because the counting loop before the total line adds to it.
            TotalPlateCount = 0
            Dim marginX As Integer = 70
            Dim marginY As Integer = 50
            e.PageSettings.Landscape = False
            Dim g As Graphics = e.Graphics

            Dim td As TankData = New TankData
            Dim PrintFont As Font = New Font("Arial", 10, FontStyle.Regular)

            Dim HeadingFont As New Font("Arial", 10, FontStyle.Bold)
            Dim TitleFont As New Font("Arial", 14, FontStyle.Bold)
            Dim FooterFont As New Font("Arial", 10, FontStyle.Bold)
            Dim OptionFont As New Font("Arial", 12, FontStyle.Regular)
            Dim DefectCount_Font As New Font("Arial", 12, FontStyle.Bold)
            Dim PrintFont_Color As SolidBrush = New SolidBrush(Color.Black)
            Dim TextArea As RectangleF = New RectangleF()

            ' The page number goes in the top right corner, before the title block is laid out.
            PrintPageNumber(g, e, Location.Top_Right)


            '*******************Title Discontinuities found on all plate*****************************
            TextArea.Width = CSng((e.PageSettings.Bounds.Width - (marginX * 2)) * 0.8)
            ' The title box is 10% of the printable height; its Bottom later anchors the heading
            ' row and the data rectangle. For example, on a 1100-high page with marginY 50, it is
            ' (1100 - 100) * 0.1 = 100 high.
            TextArea.Height = CSng((e.PageSettings.Bounds.Height - (marginY * 2)) * 0.1)
            TextArea.X = marginX
            TextArea.Y = marginY
            g.DrawString("Annular plate summary", TitleFont, PrintFont_Color, TextArea)
            TextArea.Y = TextArea.Y + TitleFont.Height
            g.DrawString(vbTab & "Tank: " & TankData.Tank.TankID, FooterFont, PrintFont_Color, TextArea)
            TextArea.Y = TextArea.Y + TitleFont.Height
            g.DrawString(vbTab & "Date: " & TankData.Tank.InspDate, FooterFont, PrintFont_Color, TextArea)
            ' Two steps of two title-line heights leave a gap of four title lines before the
            ' "Discontinuities found" line.
            TextArea.Y = TextArea.Y + TitleFont.Height + TitleFont.Height
            TextArea.Y = TextArea.Y + TitleFont.Height + TitleFont.Height
            g.DrawString("Discontinuities found on all annular plates (ignoring thresholds)", PrintFont, PrintFont_Color, TextArea)
            '*************************************************************************************


            Dim SummaryLogoRectangle As Rectangle = New Rectangle
            ' The logo box is 40% of the printable width and 7% of the printable height,
            ' right-aligned at printable width from the left edge. For example, with an 850-wide
            ' page and marginX 70: width 710 * 0.4 = 284, X = 710 - 284 = 426.
            SummaryLogoRectangle.Y = marginY
            SummaryLogoRectangle.Width = (e.PageSettings.Bounds.Width - (marginX * 2)) * 0.4
            SummaryLogoRectangle.Height = (e.PageSettings.Bounds.Height - (marginY * 2)) * 0.07
            SummaryLogoRectangle.X = (e.PageSettings.Bounds.Width - (marginX * 2)) - SummaryLogoRectangle.Width
            Dim i, p, k As Integer, RowCount_MAX As Integer, Defect_Count As Integer
            Dim DoDefects As Boolean
            ' Logo choice. Only the first page of a run (RunPatchListOnce False) with a preview
            ' and no report logo asks the user. Later pages, and printing without preview, reuse
            ' the NoLogo answer stored then.
            If PrintPreview Then
                If RunPatchListOnce = False Then
                    If TankData.Tank.ReportLogo Is Nothing Then
                        ' AbortRetryIgnore (2) Or OkCancel (1) makes 3, the YesNoCancel button
                        ' set. The result is compared with the MsgBoxResult codes 2 (Cancel), 6
                        ' (Yes) and 7 (No).
                        Dim logo As String = MsgBox("No Logo selected, Select a custom logo?" & ControlChars.CrLf & "Select cancel for no logo", MsgBoxStyle.Exclamation Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, "")
                        If logo = 2 Then '" no logo was selected
                            NoLogo = True
                        ElseIf logo = 6 Then '" YES to select a custom logo
                            ' On Yes, setLogo runs and NoLogo becomes False, but this branch draws
                            ' no image on the current page.
                            Dim rg As ReportGenerator = New ReportGenerator
                            rg.setLogo()
                            NoLogo = False
                        ElseIf logo = 7 Then '" NO = Use default logo
                            g.DrawImage(CompanyLogo, SummaryLogoRectangle)
                            NoLogo = False
                        End If
                    Else
                        g.DrawImage(TankData.Tank.ReportLogo, SummaryLogoRectangle)
                        NoLogo = False
                    End If
                Else
                    ' On later pages of a preview, this method draws the default company logo only
                    ' when the tank has no report logo and the user did not choose "no logo".
                    If (TankData.Tank.ReportLogo Is Nothing) AndAlso (NoLogo = False) Then
                        g.DrawImage(CompanyLogo, SummaryLogoRectangle)

                    End If
                End If
            Else
                ' When not previewing, the stored NoLogo answer decides, and a tank report logo
                ' takes precedence over the company logo.
                If NoLogo = False Then
                    If TankData.Tank.ReportLogo Is Nothing Then
                        g.DrawImage(CompanyLogo, SummaryLogoRectangle)
                    Else
                        g.DrawImage(TankData.Tank.ReportLogo, SummaryLogoRectangle)
                    End If
                End If
            End If
            ' The legend box is 3% of the printable width and 2% of the printable height, placed
            ' 13% down. For example, printable width 710 gives CInt(21.3) = 21. X = 710 - 9 * 21 =
            ' 521, so the ten boxes span 521 to 731.
            Dim ColorLegend As Rectangle = New Rectangle
            ColorLegend.Width = CInt((e.PageSettings.Bounds.Width - (marginX * 2)) * 0.03)
            ColorLegend.Height = (e.PageSettings.Bounds.Height - (marginY * 2)) * 0.02
            ColorLegend.X = (e.PageSettings.Bounds.Width - (marginX * 2)) - (ColorLegend.Width * 9)
            ColorLegend.Y = (e.PageSettings.Bounds.Height - (marginY * 2)) * 0.13

            Dim ColorLegendText As RectangleF = New RectangleF
            ColorLegendText.Width = ColorLegend.Width
            ColorLegendText.Height = ColorLegend.Height
            ' Labels start one heading-font size to the left of their box, so each number sits
            ' roughly under the box's left edge.
            ColorLegendText.X = ColorLegend.X - HeadingFont.Size
            ColorLegendText.Y = ColorLegend.Y + ColorLegend.Height + 1

            ' Ten swatches, for 0 to 90 in steps of 10, each coloured by get_color and labelled
            ' with its value.
            For j As Integer = 0 To 90 Step 10
                coloredbrush.Color = get_color(j)
                g.FillRectangle(coloredbrush, ColorLegend)
                g.DrawRectangle(Pens.Black, ColorLegend)
                g.DrawString(j, HeadingFont, PrintFont_Color, ColorLegendText)
                ColorLegend.X = ColorLegend.X + ColorLegend.Width
                ColorLegendText.X = ColorLegendText.X + ColorLegend.Width

            Next

            ' After the loop, the text box sits just past the last swatch. It is doubled in width
            ' so the three-digit "100" fits as the upper end of the scale.
            ColorLegendText.Width = ColorLegendText.Width * 2
            g.DrawString(100, HeadingFont, PrintFont_Color, ColorLegendText)


            ' Set after drawing so later pages of this run take the "already asked" path and do
            ' not show the logo prompt again.
            PrintPreview = True
            RunPatchListOnce = True

            ' Starts 40 units below the title box. In this method it moves only by the fixed steps
            ' after the table.
            Dim Summary_data_rectangle As New RectangleF
            Summary_data_rectangle.X = marginX
            Summary_data_rectangle.Y = TextArea.Bottom + 40
            Summary_data_rectangle.Width = (e.PageSettings.Bounds.Width - (marginX * 2)) * 0.9
            Summary_data_rectangle.Height = (e.PageSettings.Bounds.Height - (marginY * 2)) - TextArea.Bottom

            Dim row_spacing As Integer = HeadingFont.Height

            ' Integer column unit: page width / 140, rounded by CInt. With an 850-wide page, 850 /
            ' 140 = 6.07 gives 6, so each 30-unit column is 180 wide.
            Dim column_sspacing As Integer = CInt(e.PageSettings.Bounds.Size.Width / 140)
            Dim AnnularNumber_Width As Single = 30
            Dim MinDefect_Width As Single = 30
            Dim MaxDefect_Width As Single = 30
            Dim Severity_Width As Single = 30


            '*******************Separate ROW'S Input data*********************************************
            TextArea.Y = TextArea.Bottom - (HeadingFont.Height * 4) - 2
            ' The heading row is placed four heading lines (plus 2) above the title box bottom,
            ' and is indented 10 from the left margin.
            TextArea.X = marginX + 10

            g.DrawString("Annular number", HeadingFont, PrintFont_Color, TextArea)
            TextArea.X = TextArea.X + (column_sspacing * AnnularNumber_Width)
            ' Each text box's width is set equal to its new X, so wrapping width grows with the
            ' column's distance from the left edge.
            TextArea.Width = TextArea.X
            g.DrawString("Minimum discontinuity %", HeadingFont, PrintFont_Color, TextArea)
            TextArea.X = TextArea.X + (column_sspacing * MaxDefect_Width)
            TextArea.Width = TextArea.X
            g.DrawString("Maximum discontinuity %", HeadingFont, PrintFont_Color, TextArea)
            TextArea.X = TextArea.X + (column_sspacing * Severity_Width)
            TextArea.Width = TextArea.X
            g.DrawString("Severity", HeadingFont, PrintFont_Color, TextArea)
            TextArea.Y = TextArea.Y + row_spacing
            ' The rule under the headings spans the full page width, at the top of the first data
            ' row.
            g.DrawLine(Pens.Black, 0, TextArea.Top, e.PageSettings.Bounds.Width, TextArea.Top)

            ' 100 and 0 are the starting minimum and maximum; a plate that still reports exactly
            ' this pair is treated as having no discontinuity.
            Dim minDefectPercent As Integer = 100
            Dim MaxDefectPercent As Integer = 0
            Dim Patches As Patch = New Patch


            ' Plates are listed only when the tank has more than two annular plates. Otherwise the
            ' page holds just the header, and the shared flags are not reset here.
            If TankData.Tank.Annular.NoOfPlates > 2 Then
                ' Starts at the saved cursor, so a continuation page picks up at the plate after
                ' the last one printed.
                For i = CommonAtt.PlateCount To (TankData.Tank.Annular.NoOfPlates - 1)

                    minDefectPercent = 100 '030512
                    MaxDefectPercent = 0
                    Defect_Count = 0
                    ' Per-plate maximum and minimum come from arrays on the parent form, indexed
                    ' by annular plate.
                    MaxDefectPercent = Forms.FormParent.MaxDefectOfAnnular(i).MaxDefect
                    minDefectPercent = Forms.FormParent.MinDefectOfAnnular(i).MinDefect

                    ' The 0/100 pair means nothing was recorded, and the plate is left out of the
                    ' list. A 0/0 pair is still listed and prints NoDefectString.
                    If MaxDefectPercent = 0 And minDefectPercent = 100 Then
                        DoDefects = False ' catch 0% defects
                    Else
                        DoDefects = True
                    End If


                    If (DoDefects = True) Then

                        TextArea.X = marginX + 10

                        ' Annular plates are numbered from 1 on the page.
                        g.DrawString((i + 1), PrintFont, PrintFont_Color, TextArea)
                        TextArea.X = TextArea.X + (column_sspacing * MinDefect_Width)
                        TextArea.Width = TextArea.X

                        ' A maximum with a zero minimum shows 20 as the minimum. For example, min
                        ' 0 and max 35 prints 20 and 35.
                        If (MaxDefectPercent > 0) AndAlso (minDefectPercent = 0) Then
                            minDefectPercent = 20
                        End If

                        ' Only a plate with both values 0 gets the no-defect text in this column.
                        If (minDefectPercent = 0) And (MaxDefectPercent = 0) Then
                            g.DrawString(NoDefectString, PrintFont, PrintFont_Color, TextArea)
                        Else
                            g.DrawString(minDefectPercent.ToString(), PrintFont, PrintFont_Color, TextArea)
                        End If

                        TextArea.X = TextArea.X + (column_sspacing * MaxDefect_Width)
                        TextArea.Width = TextArea.X

                        ' Maximum values over 100 print as 100. The severity colour below still
                        ' uses the uncapped value.
                        If (MaxDefectPercent > 100) Then
                            g.DrawString(100, PrintFont, PrintFont_Color, TextArea)
                        ElseIf (minDefectPercent = 0) And (MaxDefectPercent = 0) Then
                            g.DrawString(NoDefectString, PrintFont, PrintFont_Color, TextArea)
                        Else
                            g.DrawString(MaxDefectPercent.ToString(), PrintFont, PrintFont_Color, TextArea)
                        End If

                        TextArea.X = TextArea.X + (column_sspacing * Severity_Width)
                        TextArea.Width = TextArea.X
                        ' The severity swatch colour comes from get_color of the maximum percent,
                        ' on the same scale as the legend.
                        coloredbrush.Color = get_color(MaxDefectPercent)
                        ' The swatch is 30 units wide and one print-font line high, drawn at the
                        ' current severity column position.
                        g.FillRectangle(coloredbrush, TextArea.X, TextArea.Y, 30, PrintFont.Height)
                        g.DrawRectangle(Pens.Black, TextArea.X, TextArea.Y, 30, PrintFont.Height)
                        ' Rows advance one heading line plus 1 unit.
                        TextArea.Y = TextArea.Y + row_spacing + 1
                        TotalNumberOfDefects_List += Defect_Count
                        Defect_Count = 0
                        DoDefects = False
                        ' Breaks when fewer than five row heights remain before the page bottom.
                        ' For example, with row_spacing 16 and PageHeight 1100, a row ending at Y
                        ' 1020 triggers it because 1020 + 80 >= 1100.
                        If TextArea.Y + (row_spacing * 5) >= PageHeight Then
                            CommonAtt.RowCount = k
                            ' Saves the next plate index, so plate i is not repeated on the next
                            ' page.
                            CommonAtt.PlateCount = i + 1
                            CommonAtt.TrackCount = 0
                            CommonAtt.PatchCount = p

                            ' for printing header on next page '05 Sep 11
                            TextArea.Y = TextArea.Bottom - (HeadingFont.Height * 4) - 2
                            ' Read by the PrintPage handler to request another page; the loop
                            ' state is otherwise lost on exit.
                            PlateListMorePages = True
                            Exit Sub
                        End If

                    End If

                Next


                ' Clears the cursor once every annular plate is listed, so the reset below and any
                ' later list start from plate 0.
                CommonAtt.PlateCount = 0
                i = 0

                ' Two blank lines separate the table from the total line.
                TextArea.Y = TextArea.Y + row_spacing
                TextArea.Y = TextArea.Y + row_spacing 'To leave a blank line between plates in the column
                Summary_data_rectangle.Y = Summary_data_rectangle.Y + row_spacing
                Summary_data_rectangle.Y = Summary_data_rectangle.Y + row_spacing

                ' The total line goes on the next page. Its resume plate is one past the last, so
                ' that page lists no annular plate again.
                If TextArea.Y + (row_spacing * 5) >= PageHeight Then
                    CommonAtt.RowCount = k
                    CommonAtt.PlateCount = TankData.Tank.Annular.NoOfPlates
                    CommonAtt.PatchCount = p
                    PlateListMorePages = True
                    Exit Sub
                End If

                ' The total line starts at X 20 with a 1000-wide box, so it is not wrapped by the
                ' column widths.
                TextArea.Width = 1000
                TextArea.X = 20
                ' Sums plate counts from tank rows 0 to RowCount_MAX into the shared
                ' TotalPlateCount.
                For k = 0 To RowCount_MAX
                    For i = 0 To TankData.Tank.Row(k).Plates.Length - 1
                        TotalPlateCount += 1
                    Next i
                Next k
                Dim ListTotalInfo As String
                ' The annular total reports Annular.NoOfPlates, including plates left out of the
                ' table as defect-free.
                ListTotalInfo = "Total number Of annular plates for Tank " & TankData.Tank.TankID & " = " & TankData.Tank.Annular.NoOfPlates
                g.DrawString(ListTotalInfo, DefectCount_Font, PrintFont_Color, TextArea)
                CommonAtt.PatchCount = 0
                TextArea.Y = TextArea.Y + row_spacing
                Summary_data_rectangle.Y = Summary_data_rectangle.Y + row_spacing

                ' End of list. Every shared cursor, counter and logo-prompt flag returns to its
                ' start value, so the next print or preview begins at plate 0 and may ask about
                ' the logo again.
                AllInfo = True
                k = 0
                CommonAtt.RowCount = 0
                AllInfo = False
                PlateListMorePages = False
                TotalNoOfPatches = 0
                RunPatchListOnce = False
                PrintPreview = False
                CommonAtt.PatchCount = 0
                CommonAtt.PlateCount = 0
                CommonAtt.RowCount = 0
                p = 0
                i = 0
                k = 0
            End If
        Catch ex As Exception
            ' Any exception stops drawing and sets HasMorePages False on the event arguments. The
            ' shared cursor and flags keep whatever values they had at that point.
            e.HasMorePages = False

        End Try

    End Sub

    ''' <summary>
    ''' Draws one page of the plate summary for every plate of every tank row, resuming at the saved
    ''' row and plate. Unlike the annular list, it prints defect-free plates too, with minimum and
    ''' maximum adjusted by CheckMinDefect.
    ''' </summary>
    Private Sub PrintPlateList(ByVal e As PrintPageEventArgs)
        Try
            ' Forces a full garbage collection of generations 0 to 2 before each page is drawn.
            GC.Collect(2)
            Dim coloredbrush As SolidBrush = New SolidBrush(Color.Black)
            TotalPlateCount = 0
            Dim marginX As Integer = 70
            Dim marginY As Integer = 50
            ' The page-break test in the plate loop uses this bounds bottom.
            Dim PageHeight As Integer = e.PageSettings.Bounds.Bottom
            e.PageSettings.Landscape = False
            Dim g As Graphics = e.Graphics

            Dim td As TankData = New TankData
            Dim PrintFont As Font = New Font("Arial", 10, FontStyle.Regular)

            Dim HeadingFont As New Font("Arial", 10, FontStyle.Bold)
            Dim TitleFont As New Font("Arial", 14, FontStyle.Bold)
            Dim FooterFont As New Font("Arial", 10, FontStyle.Bold)
            Dim OptionFont As New Font("Arial", 12, FontStyle.Regular)
            Dim DefectCount_Font As New Font("Arial", 12, FontStyle.Bold)
            Dim PrintFont_Color As SolidBrush = New SolidBrush(Color.Black)
            Dim TextArea As RectangleF = New RectangleF()

            PrintPageNumber(g, e, Location.Top_Right)


            '*******************Title Discontinuities found on all plate*****************************
            TextArea.Width = CSng((e.PageSettings.Bounds.Width - (marginX * 2)) * 0.8)
            TextArea.Height = CSng((e.PageSettings.Bounds.Height - (marginY * 2)) * 0.1)
            TextArea.X = marginX
            TextArea.Y = marginY
            g.DrawString("Plate summary", TitleFont, PrintFont_Color, TextArea)
            TextArea.Y = TextArea.Y + TitleFont.Height
            g.DrawString(vbTab & "Tank: " & TankData.Tank.TankID, FooterFont, PrintFont_Color, TextArea)
            TextArea.Y = TextArea.Y + TitleFont.Height
            g.DrawString(vbTab & "Date: " & TankData.Tank.InspDate, FooterFont, PrintFont_Color, TextArea)
            TextArea.Y = TextArea.Y + TitleFont.Height + TitleFont.Height
            TextArea.Y = TextArea.Y + TitleFont.Height + TitleFont.Height
            g.DrawString("Discontinuities found on all plates (ignoring thresholds)", PrintFont, PrintFont_Color, TextArea)
            '*************************************************************************************


            Dim SummaryLogoRectangle As Rectangle = New Rectangle
            SummaryLogoRectangle.Y = marginY
            SummaryLogoRectangle.Width = (e.PageSettings.Bounds.Width - (marginX * 2)) * 0.4
            SummaryLogoRectangle.Height = (e.PageSettings.Bounds.Height - (marginY * 2)) * 0.07
            SummaryLogoRectangle.X = (e.PageSettings.Bounds.Width - (marginX * 2)) - SummaryLogoRectangle.Width
            Dim i, k, p As Integer, Defect_Count As Integer
            ' Same logo prompt rules as the annular list. On later pages this method draws the
            ' report logo when one exists, and otherwise the company logo, unless the user chose
            ' none.
            If PrintPreview Then
                If RunPatchListOnce = False Then
                    If TankData.Tank.ReportLogo Is Nothing Then
                        Dim logo As String = MsgBox("No Logo selected, Select a custom logo?" & ControlChars.CrLf & "Select cancel for no logo", MsgBoxStyle.Exclamation Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, "")
                        If logo = 2 Then '" no logo was selected
                            NoLogo = True
                        ElseIf logo = 6 Then '" YES to select a custom logo
                            Dim rg As ReportGenerator = New ReportGenerator
                            rg.setLogo()
                            NoLogo = False
                        ElseIf logo = 7 Then '" NO = Use default logo
                            g.DrawImage(CompanyLogo, SummaryLogoRectangle)
                            NoLogo = False
                        End If
                    Else
                        g.DrawImage(TankData.Tank.ReportLogo, SummaryLogoRectangle)
                        NoLogo = False
                    End If
                Else
                    If NoLogo = False Then
                        If TankData.Tank.ReportLogo Is Nothing Then
                            g.DrawImage(CompanyLogo, SummaryLogoRectangle)
                        Else
                            g.DrawImage(TankData.Tank.ReportLogo, SummaryLogoRectangle)
                        End If
                    End If
                End If
            Else
                If NoLogo = False Then
                    If TankData.Tank.ReportLogo Is Nothing Then
                        g.DrawImage(CompanyLogo, SummaryLogoRectangle)
                    Else
                        g.DrawImage(TankData.Tank.ReportLogo, SummaryLogoRectangle)
                    End If
                End If
            End If
            Dim ColorLegend As Rectangle = New Rectangle
            ColorLegend.Width = CInt((e.PageSettings.Bounds.Width - (marginX * 2)) * 0.03)
            ColorLegend.Height = (e.PageSettings.Bounds.Height - (marginY * 2)) * 0.02
            ColorLegend.X = (e.PageSettings.Bounds.Width - (marginX * 2)) - (ColorLegend.Width * 9)
            ColorLegend.Y = (e.PageSettings.Bounds.Height - (marginY * 2)) * 0.13

            Dim ColorLegendText As RectangleF = New RectangleF
            ColorLegendText.Width = ColorLegend.Width
            ColorLegendText.Height = ColorLegend.Height
            ColorLegendText.X = ColorLegend.X - HeadingFont.Size
            ColorLegendText.Y = ColorLegend.Y + ColorLegend.Height + 1

            For j As Integer = 0 To 90 Step 10
                coloredbrush.Color = get_color(j)
                g.FillRectangle(coloredbrush, ColorLegend)
                g.DrawRectangle(Pens.Black, ColorLegend)
                g.DrawString(j, HeadingFont, PrintFont_Color, ColorLegendText)
                ColorLegend.X = ColorLegend.X + ColorLegend.Width
                ColorLegendText.X = ColorLegendText.X + ColorLegend.Width

            Next

            ColorLegendText.Width = ColorLegendText.Width * 2
            g.DrawString(100, HeadingFont, PrintFont_Color, ColorLegendText)


            PrintPreview = True
            RunPatchListOnce = True

            Dim Summary_data_rectangle As New RectangleF
            Summary_data_rectangle.X = marginX
            Summary_data_rectangle.Y = TextArea.Bottom + 40
            Summary_data_rectangle.Width = (e.PageSettings.Bounds.Width - (marginX * 2)) * 0.9
            Summary_data_rectangle.Height = (e.PageSettings.Bounds.Height - (marginY * 2)) - TextArea.Bottom

            Dim row_spacing As Integer = HeadingFont.Height

            ' The column unit here is a Single of the printable width / 140. For example, (850 -
            ' 140) / 140 = 5.07. The identifier column starts at 80, minimum at 80 + 24 * 5.07 =
            ' 201.7, maximum at 404.6 and severity at 607.4.
            Dim column_sspacing As Single = (e.PageSettings.Bounds.Size.Width - (marginX * 2)) / 140
            Dim RowPlateNumber_Width As Single = 12
            Dim MinDefect_Width As Single = 12
            Dim MaxDefect_Width As Single = 40
            Dim Severity_Width As Single = 40


            '*******************Separate ROW'S Input data*********************************************
            TextArea.Y = TextArea.Bottom - (HeadingFont.Height * 4) - 2
            TextArea.X = marginX + 10

            ' Three identifier layouts: a custom plate ID text, a single combined plate number, or
            ' separate Row and Plate columns.
            If TankData.Tank.RowPlateCUSTOMText Then
                g.DrawString("Plate ID", HeadingFont, PrintFont_Color, TextArea)
                TextArea.X = TextArea.X + (column_sspacing * RowPlateNumber_Width)
                TextArea.Width = TextArea.X

            ElseIf TankData.Tank.RowPlateRasterText And TankData.Tank.RowPlateNumbering = False Or TankData.Tank.RowPlateRasterText = False And TankData.Tank.RowPlateNumbering = False Then
                g.DrawString("Plate Number", HeadingFont, PrintFont_Color, TextArea)
                TextArea.X = TextArea.X + (column_sspacing * RowPlateNumber_Width)
                TextArea.Width = TextArea.X
            Else
                ' With RowPlateNumbering True, Row and Plate take two columns 12 units apart. The
                ' minimum column still starts 24 units from the left, as in the other layouts.
                g.DrawString("Row", HeadingFont, PrintFont_Color, TextArea)
                TextArea.X = TextArea.X + (column_sspacing * RowPlateNumber_Width)
                TextArea.Width = TextArea.X
                g.DrawString("Plate", HeadingFont, PrintFont_Color, TextArea)


            End If
            TextArea.X = TextArea.X + (column_sspacing * MinDefect_Width)
            TextArea.Width = TextArea.X
            g.DrawString("Minimum discontinuity %", HeadingFont, PrintFont_Color, TextArea)
            TextArea.X = TextArea.X + (column_sspacing * MaxDefect_Width)
            TextArea.Width = TextArea.X
            g.DrawString("Maximum discontinuity %", HeadingFont, PrintFont_Color, TextArea)
            TextArea.X = TextArea.X + (column_sspacing * Severity_Width)
            TextArea.Width = TextArea.X
            g.DrawString("Severity", HeadingFont, PrintFont_Color, TextArea)
            TextArea.Y = TextArea.Y + row_spacing
            g.DrawLine(Pens.Black, 0, TextArea.Top, e.PageSettings.Bounds.Width, TextArea.Top)

            Dim minDefectPercent As Integer = 100
            Dim MaxDefectPercent As Integer = 0
            ' Last row index; the same bound is used by the listing loop and by the total count.
            Dim RowCount_MAX As Integer = TankData.Tank.Row.Length - 1
            Dim Patches As Patch = New Patch


            ' Resumes at the saved row. After the list completes, the saved row past RowCount_MAX
            ' makes this loop run zero times.
            For k = CommonAtt.RowCount To RowCount_MAX

                ' The saved plate index applies to the resumed row only, because the cursor is
                ' reset to 0 after each row finishes.
                For i = CommonAtt.PlateCount To TankData.Tank.Row(k).Plates.Length - 1

                    minDefectPercent = 100 '030512
                    MaxDefectPercent = 0
                    Defect_Count = 0
                    ' Per-plate values come from parent-form arrays indexed by row and plate.
                    MaxDefectPercent = Forms.FormParent.MaxDefectPerPlate(k, i).MaxDefect
                    minDefectPercent = Forms.FormParent.MinDefectPerPlate(k, i).MinDefect

                    TextArea.X = marginX + 10
                    ' Each row starts at the indented left column, with its box width reset to
                    ' that X.
                    TextArea.Width = TextArea.X

                    'Print plate area identifier
                    If TankData.Tank.RowPlateCUSTOMText Then
                        g.DrawString(TankData.Tank.Row(k).Plates(i).CustomNumbering, PrintFont, PrintFont_Color, TextArea)
                        TextArea.X = TextArea.X + (column_sspacing * RowPlateNumber_Width)
                        TextArea.Width = TextArea.X
                    ElseIf TankData.Tank.RowPlateRasterText And TankData.Tank.RowPlateNumbering = False Or TankData.Tank.RowPlateRasterText = False And TankData.Tank.RowPlateNumbering = False Then
                        ' RowPlateToNumber turns the 1-based row and plate into the single printed
                        ' plate number.
                        g.DrawString(RowPlateNumberingClass.RowPlateToNumber(k + 1, i + 1), PrintFont, PrintFont_Color, TextArea)
                        TextArea.X = TextArea.X + (column_sspacing * RowPlateNumber_Width)
                        TextArea.Width = TextArea.X
                    Else
                        g.DrawString(k + 1, PrintFont, PrintFont_Color, TextArea)
                        TextArea.X = TextArea.X + (column_sspacing * RowPlateNumber_Width)
                        TextArea.Width = TextArea.X
                        g.DrawString(i + 1, PrintFont, PrintFont_Color, TextArea)
                    End If
                    TextArea.X = TextArea.X + (column_sspacing * MinDefect_Width)
                    ' Adjusts the minimum before printing. A plate with nothing recorded (max 0,
                    ' min 100) prints 20 and 0, and max 35 with min 0 prints 20 and 35.
                    minDefectPercent = CheckMinDefect(MaxDefectPercent, minDefectPercent)
                    ' Only an original 0/0 pair survives CheckMinDefect as 0/0 and prints the
                    ' no-defect text.
                    If (minDefectPercent = 0) And (MaxDefectPercent = 0) Then
                        g.DrawString(NoDefectString, PrintFont, PrintFont_Color, TextArea)
                    Else
                        g.DrawString(minDefectPercent.ToString(), PrintFont, PrintFont_Color, TextArea)
                    End If
                    TextArea.X = TextArea.X + (column_sspacing * MaxDefect_Width)
                    TextArea.Width = TextArea.X
                    ' Maxima above 100 print as 100; the severity colour uses the uncapped value.
                    If (MaxDefectPercent > 100) Then
                        g.DrawString(100, PrintFont, PrintFont_Color, TextArea)
                    ElseIf (minDefectPercent = 0) And (MaxDefectPercent = 0) Then
                        g.DrawString(NoDefectString, PrintFont, PrintFont_Color, TextArea)
                    Else
                        g.DrawString(MaxDefectPercent.ToString(), PrintFont, PrintFont_Color, TextArea)
                    End If
                    TextArea.X = TextArea.X + (column_sspacing * Severity_Width)
                    TextArea.Width = TextArea.X

                    ' Severity colour from the maximum percent, on the same scale as the legend.
                    coloredbrush.Color = get_color(MaxDefectPercent)
                    g.FillRectangle(coloredbrush, TextArea.X, TextArea.Y, 30, PrintFont.Height)
                    g.DrawRectangle(Pens.Black, TextArea.X, TextArea.Y, 30, PrintFont.Height)

                    TextArea.Y = TextArea.Y + row_spacing + 1
                    TotalNumberOfDefects_List += Defect_Count
                    Defect_Count = 0


                    ' Same page-break rule as the annular list: stop when fewer than five row
                    ' heights remain above the bounds bottom.
                    If TextArea.Y + (row_spacing * 5) >= PageHeight Then
                        CommonAtt.RowCount = k
                        ' Saves the next plate. If i was the last plate of row k, the next page's
                        ' inner loop for row k is empty and moves on to row k + 1.
                        CommonAtt.PlateCount = i + 1
                        CommonAtt.TrackCount = 0
                        CommonAtt.PatchCount = p

                        ' for printing header on next page '05 Sep 11
                        TextArea.Y = TextArea.Bottom - (HeadingFont.Height * 4) - 2
                        PlateListMorePages = True
                        Exit Sub
                    End If
                Next
                ' Clears the plate cursor so the next row starts at its first plate.
                CommonAtt.PlateCount = 0
                i = 0
            Next

            TextArea.Y = TextArea.Y + row_spacing
            TextArea.Y = TextArea.Y + row_spacing 'To leave a blank line between plates in the column
            Summary_data_rectangle.Y = Summary_data_rectangle.Y + row_spacing
            Summary_data_rectangle.Y = Summary_data_rectangle.Y + row_spacing

            ' Overflow test for the total line. It uses Summary_data_rectangle, which moves only
            ' by the fixed steps above, not per printed row.
            If Summary_data_rectangle.Y >= e.PageSettings.Bounds.Bottom Then
                CommonAtt.RowCount = k
                ' After the loops, k is RowCount_MAX + 1 and i is 0. Saving them makes the next
                ' page skip the table and print only the total.
                CommonAtt.PlateCount = i
                CommonAtt.PatchCount = p
                PlateListMorePages = True
                Exit Sub
            End If

            TextArea.Width = 1000
            TextArea.X = 20
            ' Counts every plate in every row. For example, rows with 10 and 12 plates give 22.
            For k = 0 To RowCount_MAX
                For i = 0 To TankData.Tank.Row(k).Plates.Length - 1
                    TotalPlateCount += 1
                Next i
            Next k
            Dim ListTotalInfo As String
            ' The total is the full plate count, whether or not any plate had a discontinuity.
            ListTotalInfo = "Total number Of plates for Tank " & TankData.Tank.TankID & " = " & TotalPlateCount
            g.DrawString(ListTotalInfo, DefectCount_Font, PrintFont_Color, TextArea)
            CommonAtt.PatchCount = 0
            TextArea.Y = TextArea.Y + row_spacing
            Summary_data_rectangle.Y = Summary_data_rectangle.Y + row_spacing

            ' End of list: every shared cursor, counter and logo-prompt flag returns to its start
            ' value for the next print or preview.
            AllInfo = True
            k = 0
            CommonAtt.RowCount = 0
            AllInfo = False
            PlateListMorePages = False
            TotalNoOfPatches = 0
            RunPatchListOnce = False
            PrintPreview = False
            CommonAtt.PatchCount = 0
            CommonAtt.PlateCount = 0
            CommonAtt.RowCount = 0
            p = 0
            i = 0
            k = 0
        Catch ex As Exception
            ' Any exception stops drawing and sets HasMorePages False on the event arguments. The
            ' shared cursor is left as it was.
            e.HasMorePages = False

        End Try

    End Sub

    ''' <summary>
    ''' Normalises a plate's minimum percent for printing. A zero minimum with a positive maximum
    ''' becomes 20, and the untouched 100 minimum with a 0 maximum also becomes 20. For example,
    ''' (35, 0) gives 20, (0, 100) gives 20, (0, 0) stays 0 and (35, 12) stays 12.
    ''' </summary>
    Public Function CheckMinDefect(max_defect As Integer, min_defect As Integer) As Integer
        If (max_defect > 0) AndAlso (min_defect = 0) Then
            min_defect = 20
        End If
        If (max_defect = 0) AndAlso (min_defect = 100) Then
            min_defect = 20
        End If
        Return min_defect
    End Function

    ''' <summary>
    ''' Runs once before the first page of the plate list. It clears the finished flag, the shared
    ''' row, plate, track and patch cursor, and the plate and defect totals, so the list starts at
    ''' row 0, plate 0.
    ''' </summary>
    Private Sub DocPlateWithDefectsList_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles DocPlateWithDefectsList.BeginPrint
        DocPatchPlate.OriginAtMargins = False
        FinishedPlateList = False
        CommonAtt.RowCount = 0
        CommonAtt.PlateCount = 0
        CommonAtt.TrackCount = 0
        CommonAtt.PatchCount = 0
        TotalPlateCount = 0
        TotalNumberOfDefects_List = 0
        DocPatchPlate.DocumentName = "Plate List"

    End Sub

    ''' <summary>
    ''' PrintPage handler for the plate list. It draws one page through PrintPlateList and turns the
    ''' flag left by that call into HasMorePages.
    ''' </summary>
    Private Sub DocPlateWithDefectsList_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles DocPlateWithDefectsList.PrintPage
        DocPatchPlate.OriginAtMargins = False
        ' The page margins are assigned from the page bounds before drawing.
        e.PageSettings.Margins.Left = e.PageSettings.Bounds.Left + 1
        e.PageSettings.Margins.Top = e.PageSettings.Bounds.Top + 1
        e.PageSettings.Margins.Bottom = e.PageSettings.Bounds.Bottom - 1
        e.PageSettings.Margins.Right = e.PageSettings.Bounds.Right - 1
        ' Once the list has finished, later PrintPage events for this document draw nothing.
        If FinishedPlateList = False Then

            PrintPlateList(e)

            If PlateListMorePages Then
                e.HasMorePages = True
                ' The flag is cleared after being read; PrintPlateList sets it again whenever the
                ' next page also breaks early.
                PlateListMorePages = False
            Else
                e.HasMorePages = False
                PlateListMorePages = False
                ' Marks the list done after the page that printed the total line.
                FinishedPlateList = True
            End If
        End If
    End Sub

#End Region

End Class
