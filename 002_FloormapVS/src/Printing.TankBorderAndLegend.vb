' Draws the fixed parts of the printed tank pages: a frame, the company and SilverLogo images, a
' heading chosen from the CommonAtt print flags, a two-column table of tank details, a colour
' legend and a page number. TankBorderAndInfo lays these out from the page's MarginBounds size. In
' portrait it frames the top three quarters of the page, and in landscape it uses a left-hand
' panel a quarter of the width. It calls LegendPrint or LegendPrintTopBottom to fill the legend
' box it sizes. SymbolPrint and SymbolVacPrint draw symbol keys on a seven-row grid inside a
' rectangle their caller passes in. The DocPlate handlers print one annular or plate page per job
' and, once the job ends, assign SinglePlateStruct.TempPlate to PlateCoor.
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports FloormapVS.Common
Partial Public Class Printing


    ''' <summary>
    ''' Draws the frame and title block for a tank printout, branching on Landscape. Every position
    ''' comes from e.MarginBounds.Size and is measured from 0,0, so the layout sits wherever the
    ''' Graphics origin is. Portrait puts the logos, heading, legend and a nine-row info table under
    ''' a frame covering the top 75% of the height. Landscape stacks the logo, heading, an eight-row
    ''' table and the legend in a left panel 25% of the width. Fonts created in each branch are
    ''' disposed at its end.
    ''' </summary>
    Private Sub TankBorderAndInfo(ByVal Landscape As Boolean, ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal g As Graphics)
        Dim Aplate As New TankData
        Dim DrawingRect As New Rectangle
        DrawingRect = New Rectangle
        ' Only the margin size is used, not MarginBounds.Location, so this outer frame starts at
        ' the Graphics origin and every later box is placed relative to it.
        DrawingRect.Width = e.MarginBounds.Size.Width
        DrawingRect.Height = e.MarginBounds.Size.Height
        DrawingRect.X = 0
        DrawingRect.Y = 0
        Dim Rect As New Rectangle
        Rect = New Rectangle
        Dim LegendRect As New Rectangle
        LegendRect = New Rectangle
        Dim SilverLogoRect As New RectangleF
        SilverLogoRect = New RectangleF
        Dim CompanyLogoRect As New RectangleF
        CompanyLogoRect = New RectangleF


        g.DrawRectangle(Pens.Black, DrawingRect)
        If Landscape = False Then

            ' Portrait: the upper 75% of the height is framed off, and the title block fills the
            ' quarter below it; with an 800 x 1000 margin area this frame is 800 x 750.
            Rect.Width = e.MarginBounds.Size.Width
            Rect.Height = e.MarginBounds.Size.Height * 0.75
            Rect.X = 0
            Rect.Y = 0
            g.DrawRectangle(Pens.Black, Rect)

            'Cteate Company Logo Rectangle
            CompanyLogoRect.X = 1
            ' The logo sits one unit inside the lower-left corner under the frame and takes 30% of
            ' the width by 10% of the height, less 2 on each dimension; with 800 x 1000 it is 238
            ' x 98 at 1,751.
            CompanyLogoRect.Y = e.MarginBounds.Size.Height * 0.75 + 1
            CompanyLogoRect.Width = e.MarginBounds.Size.Width * 0.3 - 2
            CompanyLogoRect.Height = e.MarginBounds.Size.Height * 0.1 - 2
            ' DrawImage Company logo in to the rectangle
            g.DrawImage(Common.CommonAtt.CompanyLogo, CompanyLogoRect)

            'Cteate Milabex Logo Rectangle
            SilverLogoRect.Width = e.MarginBounds.Size.Width * 0.12
            SilverLogoRect.Height = e.MarginBounds.Size.Height * 0.05
            ' SilverLogo is anchored to the bottom of the outer frame and 50 units in from its
            ' right edge, so it keeps the same corner for any page size.
            SilverLogoRect.X = DrawingRect.Width - SilverLogoRect.Width - 50
            SilverLogoRect.Y = DrawingRect.Bottom - SilverLogoRect.Height
            g.DrawImage(SilverLogo, SilverLogoRect)


            'Pring Legend and colour boxes
            LegendRect.X = 0
            ' The legend box starts one unit above the 75% line and is 40% of the width; its
            ' height takes away 65% of the page height and the logo height, so with 800 x 1000 and
            ' a 98-high logo it is 319 x 253 at 0,749. LegendPrint draws into it before the
            ' outline, so the border ends up on top.
            LegendRect.Y = e.MarginBounds.Size.Height * 0.75 - 1
            LegendRect.Width = e.MarginBounds.Size.Width * 0.4 - 1
            LegendRect.Height = e.MarginBounds.Size.Height - e.MarginBounds.Size.Height * 0.65 - CompanyLogoRect.Height + 1
            LegendPrint(g, LegendRect)
            g.DrawRectangle(Pens.Black, LegendRect)

            ' Print Tank Layout Print Out Name 
            Dim HeadingRectTxt As New RectangleF
            HeadingRectTxt = New RectangleF
            ' The heading box begins just right of the company logo and spans 60% of the width by
            ' 10% of the height; the font size is an eighth of that height, 12.5 for a 1000-high
            ' page.
            HeadingRectTxt.X = CompanyLogoRect.Width + 3
            HeadingRectTxt.Y = e.MarginBounds.Size.Height * 0.75
            HeadingRectTxt.Width = e.MarginBounds.Size.Width * 0.6
            HeadingRectTxt.Height = e.MarginBounds.Size.Height * 0.1
            Dim strFormat As New StringFormat()
            strFormat.Alignment = StringAlignment.Center
            Dim TankLayoutFont As Font = New Font("Arial", HeadingRectTxt.Height / 8, System.Drawing.FontStyle.Bold)
            ' ShowMaxTrackPrint and the top/bottom flag each pick a single heading; otherwise the
            ' three remaining flags are tested independently, so when more than one is set, each
            ' of their headings is drawn into the same box.
            If Common.CommonAtt.ShowMaxTrackPrint = True Then
                g.DrawString("Maximum discontinuity per track", TankLayoutFont, Brushes.Black, HeadingRectTxt, strFormat)
            ElseIf Common.CommonAtt.PrintTankIdentifyTopBottomInformation = True Then
                g.DrawString("Identify Top and Bottom Discontinuities", TankLayoutFont, Brushes.Black, HeadingRectTxt, strFormat)
            Else
                If Common.CommonAtt.PlateNumberingPrinting = True Then
                    g.DrawString("Tank Floor Numbering System", TankLayoutFont, Brushes.Black, HeadingRectTxt, strFormat)
                End If
                If Common.CommonAtt.PrintSymbols = True Then
                    g.DrawString("Tank Floor Layout Plus Symbols", TankLayoutFont, Brushes.Black, HeadingRectTxt, strFormat)
                End If
                If Common.CommonAtt.PrintCompleteTank = True Then
                    g.DrawString("Tank Floor Layout Showing Discontinuities", TankLayoutFont, Brushes.Black, HeadingRectTxt, strFormat)
                End If
            End If

            'Print tank Information in Two Columns
            Dim InfoBoxRect As New RectangleF
            InfoBoxRect = New RectangleF
            InfoBoxRect.X = CompanyLogoRect.Width
            ' The table starts below the heading by one heading-font line height, so its first row
            ' clears the heading text; each of its two columns is half of 60% of the width, 240
            ' for an 800-wide page.
            InfoBoxRect.Y = HeadingRectTxt.Y + TankLayoutFont.GetHeight(g)
            InfoBoxRect.Width = e.MarginBounds.Size.Width * (0.6) / 2
            ' The box runs from just under the heading text down to the bottom of the frame.
            InfoBoxRect.Height = DrawingRect.Bottom - InfoBoxRect.Y

            ' The same StringFormat is reused, switched to left alignment for labels and values
            ' after the centred heading.
            strFormat.Alignment = StringAlignment.Near

            Dim SmallTextBoxHeight As Single
            ' The height is split into ten rows: a blank leading row and nine label rows.
            SmallTextBoxHeight = InfoBoxRect.Height / 10
            ' Both table fonts are a sixth of a row height, so the text scales with the space left
            ' between the heading and the bottom of the frame.
            Dim LableFont As Font = New Font("Arial", (SmallTextBoxHeight) / 6, System.Drawing.FontStyle.Bold)
            Dim ValueFont As Font = New Font("Arial", (SmallTextBoxHeight) / 6, System.Drawing.FontStyle.Regular)
            Dim sMaxTrackWidth As String
            ' The last table value shows BloatedDefectSize only when ShowBloatedDefects is on;
            ' otherwise the row reads Not used.
            If Common.CommonAtt.ShowBloatedDefects = True Then
                sMaxTrackWidth = Common.CommonAtt.BloatedDefectSize
            Else
                sMaxTrackWidth = "Not used"
            End If
            ' LableString and TankValues are paired by index, so a row added to one must be added
            ' to the other at the same position.
            Dim LableString() As String = {"Tank",
                                              "Location",
                                              "Client",
                                              "Operator Company",
                                              "Inner Tank Diameter",
                                              "Outer Tank Diameter",
                                              "Lower Threshold",
                                              "Upper Threshold",
                                              "Defect Enhancment Setting"}
            ' Both diameters go through Measure_Display with the unit text appended: the inner
            ' value doubles Annular.InnerDiameter, and the outer value doubles InnerDiameter plus
            ' Annular.Width, so InnerDiameter 10 and Width 1 give 20 and 22 before formatting.
            Dim TankValues As String() = {TankData.Tank.TankID,
                                        TankData.Tank.Location,
                                        TankData.Tank.Client,
                                        TankData.Tank.Company,
                                        Forms.FormParent.Measure_Display(TankData.Tank.Annular.InnerDiameter * 2) & " " & CommonAtt.UnitTxt,
                                        Forms.FormParent.Measure_Display((TankData.Tank.Annular.InnerDiameter + TankData.Tank.Annular.Width) * 2) & " " & CommonAtt.UnitTxt,
                                        CommonAtt.MinLossThreshold & "%",
                                        CommonAtt.MaxLossThreshold & "%", sMaxTrackWidth}
            Dim InfoBoxTextRect As New RectangleF
            InfoBoxTextRect = New RectangleF
            InfoBoxTextRect.X = InfoBoxRect.X
            InfoBoxTextRect.Y = InfoBoxRect.Y + (SmallTextBoxHeight)
            InfoBoxTextRect.Height = SmallTextBoxHeight
            InfoBoxTextRect.Width = InfoBoxRect.Width
            ' i steps 0, 2, 4 up to 16, so i / 2 gives row k from 0 to 8. Row k is drawn at
            ' InfoBoxRect.Y plus k + 1 row heights, leaving the first row empty. The label goes in
            ' the left column and the value one column width to the right, and X is reset
            ' afterwards so the next label starts at the left again.
            For i As Integer = 0 To (LableString.Length * 2 - 1) Step +2
                InfoBoxTextRect.Y = (InfoBoxRect.Y) + ((SmallTextBoxHeight) * (i / 2)) + SmallTextBoxHeight
                g.DrawString(LableString(i / 2), LableFont, Brushes.Black, InfoBoxTextRect, strFormat)
                InfoBoxTextRect.X = InfoBoxRect.X + InfoBoxTextRect.Width
                g.DrawString(TankValues(i / 2), ValueFont, Brushes.Black, InfoBoxTextRect, strFormat)
                InfoBoxTextRect.X = InfoBoxRect.X
            Next
            TankLayoutFont.Dispose()
            LableFont.Dispose()
            ValueFont.Dispose()
        Else
            ' Landscape: a panel a quarter of the page width and the full height is framed down
            ' the left side, and the whole title block is placed inside it.
            Rect.Width = e.MarginBounds.Size.Width * (0.25)
            Rect.Height = e.MarginBounds.Size.Height
            Rect.X = 0
            Rect.Y = 0
            g.DrawRectangle(Pens.Black, Rect)

            'Cteate Company Logo Rectangle
            CompanyLogoRect.X = 2
            ' The logo fills the top 12% of the panel, inset 2 units on each side; with a 1000 x
            ' 800 margin area it is 246 x 92.
            CompanyLogoRect.Y = 2
            CompanyLogoRect.Width = e.MarginBounds.Size.Width * (0.25) - 4
            CompanyLogoRect.Height = e.MarginBounds.Size.Height * (0.12) - 4

            ' DrawImage Company logo in to the rectangle
            g.DrawImage(Common.CommonAtt.CompanyLogo, CompanyLogoRect)

            'Cteate Milabex Logo Rectangle
            SilverLogoRect.Width = e.MarginBounds.Size.Width * (0.1)
            SilverLogoRect.Height = e.MarginBounds.Size.Height * (0.05)
            SilverLogoRect.X = DrawingRect.Width - SilverLogoRect.Width - 50
            SilverLogoRect.Y = DrawingRect.Bottom - SilverLogoRect.Height
            g.DrawImage(SilverLogo, SilverLogoRect)

            ' The legend takes the bottom 30% of the panel, lifted one unit off the frame bottom;
            ' with an 800-high page it is 250 x 240 at 0,559.
            LegendRect.Width = e.MarginBounds.Size.Width * (0.25)
            LegendRect.Height = e.MarginBounds.Size.Height * (0.3)
            LegendRect.X = 0
            LegendRect.Y = DrawingRect.Bottom - LegendRect.Height - 1


            'Pring Legend and colour boxes
            If Common.CommonAtt.ShowMaxTrack = True Then
                LegendPrint(g, LegendRect)
                g.DrawRectangle(Pens.Black, LegendRect)
            ElseIf Common.CommonAtt.PrintTankIdentifyTopBottomInformation = True Then
                LegendPrintTopBottom(g, LegendRect)
                g.DrawRectangle(Pens.Black, LegendRect)
            ElseIf (Common.CommonAtt.PlateNumberingPrinting = True) Then
            ElseIf (Common.CommonAtt.PrintCompleteTank = True) Then
                LegendPrint(g, LegendRect)
                g.DrawRectangle(Pens.Black, LegendRect)
            ElseIf (Common.CommonAtt.PrintSymbols = True) Then
            End If

            ' Print Tank Layout Print Out Name 
            Dim HeadingRectTxt As New RectangleF
            HeadingRectTxt = New RectangleF
            ' The heading sits directly under the logo, across the panel width and 10% of the page
            ' height; its font is a fifth of that height, larger relative to its box than the
            ' portrait heading.
            HeadingRectTxt.X = 0
            HeadingRectTxt.Y = CompanyLogoRect.Bottom
            HeadingRectTxt.Width = e.MarginBounds.Size.Width * 0.25
            HeadingRectTxt.Height = e.MarginBounds.Size.Height * (0.1)
            Dim strFormat As New StringFormat()
            strFormat.Alignment = StringAlignment.Center
            Dim VerboText As String = ""
            Dim TankLayoutFont As Font = New Font("Arial", HeadingRectTxt.Height / 5, System.Drawing.FontStyle.Bold)
            ' The first true flag sets VerboText, which is drawn once below; the complete-tank
            ' wording inserts PrintoutSurfaceText. When no flag is set, VerboText stays empty.
            If CommonAtt.ShowMaxTrackPrint = True Then
                VerboText = "Maximum Discontinuity Per Track"
            ElseIf Common.CommonAtt.PrintTankIdentifyTopBottomInformation = True Then
                VerboText = "Identify Top and Bottom Discontinuities"
            ElseIf (Common.CommonAtt.PlateNumberingPrinting = True) Then
                VerboText = "Tank Floor Numbering System"
            ElseIf (Common.CommonAtt.PrintCompleteTank = True) Then
                VerboText = "Tank Floor Layout Showing " & Common.CommonAtt.PrintoutSurfaceText & " Discontinuities"
            ElseIf (Common.CommonAtt.PrintSymbols = True) Then
                VerboText = "Tank Floor Layout With Symbols"
            ElseIf Common.CommonAtt.PrintTankIdentifyTopBottom = True Then
                ' This branch draws its heading directly, so VerboText is still empty when the
                ' shared DrawString below runs.
                g.DrawString("Identify Top and Bottom Discontinuities", TankLayoutFont, Brushes.Black, HeadingRectTxt, strFormat)
            End If
            g.DrawString(VerboText, TankLayoutFont, Brushes.Black, HeadingRectTxt, strFormat)

            'Print tank Information in Two Columns
            Dim InfoBoxRect As New RectangleF
            InfoBoxRect = New RectangleF
            ' The table is indented 15 units, and its height is whatever remains after the
            ' SilverLogo, heading and legend heights, split into ten rows as in portrait.
            InfoBoxRect.X = 15
            InfoBoxRect.Y = HeadingRectTxt.Bottom
            InfoBoxRect.Width = e.MarginBounds.Size.Width * (0.25) / 2
            InfoBoxRect.Height = e.MarginBounds.Size.Height - SilverLogoRect.Height - HeadingRectTxt.Height - LegendRect.Height
            Dim SmallTextBoxHeight As Single
            strFormat.Alignment = StringAlignment.Near
            SmallTextBoxHeight = InfoBoxRect.Height / 10
            Dim LableFont As Font = New Font("Arial", (SmallTextBoxHeight) / 6, System.Drawing.FontStyle.Bold)
            Dim ValueFont As Font = New Font("Arial", (SmallTextBoxHeight) / 6, System.Drawing.FontStyle.Regular)
            ' Landscape has eight rows: there is no inner diameter, and the last value is
            ' BloatedDefectSize whatever ShowBloatedDefects holds.
            Dim LableString() As String = {"Tank",
                                              "Location",
                                              "Client",
                                              "Operator Company",
                                              "Outer Tank Diameter",
                                              "Lower Threshold",
                                              "Upper Threshold",
                                              "Defect Enhancment Setting"}
            Dim TankValues As String() = {TankData.Tank.TankID,
                                        TankData.Tank.Location,
                                        TankData.Tank.Client,
                                        TankData.Tank.Company,
                                        Forms.FormParent.Measure_Display((TankData.Tank.Annular.InnerDiameter + TankData.Tank.Annular.Width) * 2) & " " & CommonAtt.UnitTxt,
                                        CommonAtt.MinLossThreshold & "%",
                                        CommonAtt.MaxLossThreshold & "%",
                                        CommonAtt.BloatedDefectSize}
            Dim InfoBoxTextRect As New RectangleF
            InfoBoxTextRect = New RectangleF
            InfoBoxTextRect.X = InfoBoxRect.X
            InfoBoxTextRect.Y = InfoBoxRect.Y + (SmallTextBoxHeight)
            InfoBoxTextRect.Height = SmallTextBoxHeight
            InfoBoxTextRect.Width = InfoBoxRect.Width
            ' Same even-step index scheme as portrait, here covering rows 0 to 7.
            For i As Integer = 0 To (LableString.Length * 2 - 1) Step +2
                InfoBoxTextRect.Y = (InfoBoxRect.Y) + ((SmallTextBoxHeight) * (i / 2)) + SmallTextBoxHeight
                ' The label column is narrowed to 80% of the table width, and values start at that
                ' width plus 5, measured from 0 rather than InfoBoxRect.X; with a 1000-wide page
                ' the table is 125 wide, labels start at 15 and are 100 wide, and values start at
                ' 105.
                InfoBoxTextRect.Width = InfoBoxRect.Width * 0.8
                g.DrawString(LableString(i / 2), LableFont, Brushes.Black, InfoBoxTextRect, strFormat)
                InfoBoxTextRect.X = InfoBoxTextRect.Width + 5
                InfoBoxTextRect.Width = (InfoBoxRect.Width) * 1
                g.DrawString(TankValues(i / 2), ValueFont, Brushes.Black, InfoBoxTextRect, strFormat)
                InfoBoxTextRect.X = InfoBoxRect.X
            Next
            TankLayoutFont.Dispose()
            LableFont.Dispose()
            ValueFont.Dispose()
        End If

        ' Runs after either branch, so both orientations put the page number in the bottom-right
        ' corner.
        PrintPageNumber(g, e, Location.Bottom_Right)
    End Sub

    ''' <summary>
    ''' Draws the top/bottom legend into rect: a centred title, then rows 2 to 4 with a colour box
    ''' in the right half and its label at the left. Rows are a sixth of rect high, so with a
    ''' 240-high rect boxes are 40 high at rect.Top + 81, 121 and 161. Each colour comes from
    ''' GetSurfaceIdentityColour, called with 100, 0 and 150 as the second argument.
    ''' </summary>
    Private Sub LegendPrintTopBottom(ByVal g As Graphics, ByVal rect As Rectangle)
        ' Assigning to Integer rounds the divisions; half of textsize becomes the font size, and
        ' textsize is taken off the box width so the boxes stop short of the right edge.
        Dim textsize As Integer = rect.Height / 12
        Dim boxheight As Integer = rect.Height / 6
        Dim boxwidth As Integer = rect.Width / 2 - textsize
        Dim i As Integer = 0
        Dim Acolour As New ColourClass
        Dim LegendRect As New Rectangle
        LegendRect = New Rectangle

        ' Boxes start at the horizontal middle of rect, with rect.Left added, whereas the title
        ' below is centred on rect.Width / 2 without it.
        LegendRect.X = Convert.ToInt32(rect.Width / 2) + rect.Left
        LegendRect.Width = boxwidth
        LegendRect.Height = boxheight

        Dim LegendFont As New Font("arial", Convert.ToInt32(textsize / 2), FontStyle.Bold)
        Dim strFormat As New StringFormat()
        strFormat.Alignment = StringAlignment.Center
        g.DrawString("Identify Top/Bottom Colour Scheme", LegendFont, Brushes.Black, rect.Width / 2, rect.Top, strFormat)
        Dim Atext As String
        Dim AcolourClass As New ColourClass
        Dim valuefont As New Font("arial", Convert.ToInt32(textsize / 2), FontStyle.Regular)
        ' Row 1 only sets Y and draws nothing, leaving a blank row under the title; each row's
        ' brush is created and disposed inside the loop.
        For i = 1 To 4
            Dim ABrush As New SolidBrush(Color.Black)
            Select Case i
                Case 1
                    LegendRect.Y = (boxheight) * i + rect.Top + 1
                Case 2 'Top
                    LegendRect.Y = (boxheight) * i + rect.Top + 1
                    ABrush.Color = AcolourClass.GetSurfaceIdentityColour(0, 100, ColourClass.DefectDrawingColour.Colour)
                    g.FillRectangle(ABrush, LegendRect)
                    Atext = "Top"
                    g.DrawString(Atext, valuefont, Brushes.Black, rect.Left + 10, LegendRect.Y)
                Case 3 'Btm
                    LegendRect.Y = (boxheight) * i + rect.Top + 1
                    ABrush.Color = AcolourClass.GetSurfaceIdentityColour(0, 0, ColourClass.DefectDrawingColour.Colour)
                    g.FillRectangle(ABrush, LegendRect)
                    Atext = "Bottom"
                    g.DrawString(Atext, valuefont, Brushes.Black, rect.Left + 10, LegendRect.Y)
                Case 4 'Both
                    LegendRect.Y = (boxheight) * i + rect.Top + 1
                    ABrush.Color = AcolourClass.GetSurfaceIdentityColour(0, 150, ColourClass.DefectDrawingColour.Colour)
                    g.FillRectangle(ABrush, LegendRect)
                    Atext = "Both"
                    g.DrawString(Atext, valuefont, Brushes.Black, rect.Left + 10, LegendRect.Y)
                Case Else
            End Select
            ABrush.Dispose()
        Next
        Dim lineheight As Integer
        LegendRect.Y = (textsize) * i + rect.Top + 1
        lineheight = LegendRect.Bottom - (textsize / 2)
        LegendFont.Dispose()
        valuefont.Dispose()
    End Sub


    ''' <summary>
    ''' Draws the loss-percentage legend: a title row, up to eight 10% bands from 20% to 100%, then
    ''' a red Weld Discontinuity line. Each row is a twelfth of rect high and keeps its fixed slot,
    ''' so bands outside the thresholds leave gaps rather than closing up.
    ''' </summary>
    Private Sub LegendPrint(ByVal g As Graphics, ByVal rect As Rectangle)
        ' With the 253-high portrait legend, textsize is 21, so the twelve rows fill 252 units;
        ' fonts use half of it, and Convert.ToInt32(10.5) rounds to even, giving 10.
        Dim textsize As Integer = rect.Height / 12
        Dim boxwidth As Integer = rect.Width / 2 - textsize
        Dim i As Integer = 0
        Dim Acolourclass As New ColourClass
        Dim LegendRect As New Rectangle
        LegendRect = New Rectangle

        ' Colour boxes sit in the right half of rect, one row height narrower than that half, and
        ' are exactly one row high, so adjacent bands touch.
        LegendRect.X = Convert.ToInt32(rect.Width / 2) + rect.Left
        LegendRect.Width = boxwidth
        LegendRect.Height = textsize

        Dim LegendFont As New Font("arial", Convert.ToInt32(textsize / 2), FontStyle.Bold)
        Dim strFormat As New StringFormat()
        strFormat.Alignment = StringAlignment.Center
        ' The title is centred on rect.Width / 2 at rect.Top + 1 without adding rect.Left; both
        ' callers here pass a rect whose X is 0.
        g.DrawString("Discontinuity Colour Scheme", LegendFont, Brushes.Black, rect.Width / 2, rect.Top + 1, strFormat)
        Dim Atext As String
        Dim valuefont As New Font("arial", Convert.ToInt32(textsize / 2), FontStyle.Regular)
        For i = 1 To 9
            Dim ABrush As New SolidBrush(Color.Black)
            Select Case i
                Case 1
                    LegendRect.Y = (textsize) * i + rect.Top + 1
                Case 2 'Less30
                    ' A band is drawn only when it overlaps the threshold range: MinLossThreshold
                    ' below the band's upper bound and MaxLossThreshold at or above its lower
                    ' bound. With Min 40 and Max 70, bands 40% to 79% appear, while 30%-39% fails
                    ' 40 < 40 and 80%-89% fails 70 >= 80.
                    If CommonAtt.MinLossThreshold < 30 AndAlso CommonAtt.MaxLossThreshold >= 20 Then
                        LegendRect.Y = (textsize) * i + rect.Top + 1
                        ABrush.Color = ColourClass.Colour.Less30
                        g.FillRectangle(ABrush, LegendRect)
                        Atext = "20% - 29%"
                        g.DrawString(Atext, valuefont, Brushes.Black, rect.Left + 10, LegendRect.Y)
                    End If
                Case 3 'Less40
                    If CommonAtt.MinLossThreshold < 40 AndAlso CommonAtt.MaxLossThreshold >= 30 Then
                        LegendRect.Y = (textsize) * i + rect.Top + 1
                        ABrush.Color = ColourClass.Colour.Less40
                        g.FillRectangle(ABrush, LegendRect)
                        Atext = "30% - 39%"
                        g.DrawString(Atext, valuefont, Brushes.Black, rect.Left + 10, LegendRect.Y)
                    End If
                Case 4 'Less50
                    If CommonAtt.MinLossThreshold < 50 AndAlso CommonAtt.MaxLossThreshold >= 40 Then
                        LegendRect.Y = (textsize) * i + rect.Top + 1
                        ABrush.Color = ColourClass.Colour.Less50
                        g.FillRectangle(ABrush, LegendRect)
                        Atext = "40% - 49%"
                        g.DrawString(Atext, valuefont, Brushes.Black, rect.Left + 10, LegendRect.Y)
                    End If
                Case 5 'Less60
                    If CommonAtt.MinLossThreshold < 60 AndAlso CommonAtt.MaxLossThreshold >= 50 Then
                        LegendRect.Y = (textsize) * i + rect.Top + 1
                        ABrush.Color = ColourClass.Colour.Less60
                        g.FillRectangle(ABrush, LegendRect)
                        Atext = "50% - 59%"
                        g.DrawString(Atext, valuefont, Brushes.Black, rect.Left + 10, LegendRect.Y)
                    End If
                Case 6 'Less70
                    If CommonAtt.MinLossThreshold < 70 AndAlso CommonAtt.MaxLossThreshold >= 60 Then
                        LegendRect.Y = (textsize) * i + rect.Top + 1
                        ABrush.Color = ColourClass.Colour.Less70
                        g.FillRectangle(ABrush, LegendRect)
                        Atext = "60% - 69%"
                        g.DrawString(Atext, valuefont, Brushes.Black, rect.Left + 10, LegendRect.Y)
                    End If
                Case 7 'Less80 
                    If CommonAtt.MinLossThreshold < 80 AndAlso CommonAtt.MaxLossThreshold >= 70 Then
                        LegendRect.Y = (textsize) * i + rect.Top + 1
                        ABrush.Color = ColourClass.Colour.Less80
                        g.FillRectangle(ABrush, LegendRect)
                        Atext = "70% - 79%"
                        g.DrawString(Atext, valuefont, Brushes.Black, rect.Left + 10, LegendRect.Y)
                    End If
                Case 8 'Less90 
                    If CommonAtt.MinLossThreshold < 90 AndAlso CommonAtt.MaxLossThreshold >= 80 Then
                        LegendRect.Y = (textsize) * i + rect.Top + 1
                        ABrush.Color = ColourClass.Colour.Less90
                        g.FillRectangle(ABrush, LegendRect)
                        Atext = "80% - 89%"
                        g.DrawString(Atext, valuefont, Brushes.Black, rect.Left + 10, LegendRect.Y)
                    End If
                Case 9 'Less100 
                    If CommonAtt.MinLossThreshold < 100 AndAlso CommonAtt.MaxLossThreshold >= 90 Then
                        LegendRect.Y = (textsize) * i + rect.Top + 1
                        ABrush.Color = ColourClass.Colour.Less100
                        g.FillRectangle(ABrush, LegendRect)
                        Atext = "90% - 100%"
                        g.DrawString(Atext, valuefont, Brushes.Black, rect.Left + 10, LegendRect.Y)
                    End If
                Case Else
            End Select
            ABrush.Dispose()
        Next
        Dim lineheight As Integer
        ' After the For loop, i is 10, one past its end value, so the weld entry always goes in
        ' row 10 whichever bands were drawn.
        LegendRect.Y = (textsize) * i + rect.Top + 1
        Dim ApenRed As New Pen(Color.Red, 2)
        ' The red line runs across the box column half a row above the box bottom, through its
        ' vertical centre.
        lineheight = LegendRect.Bottom - (textsize / 2)
        g.DrawLine(ApenRed, LegendRect.X, lineheight, LegendRect.Right, lineheight)
        Atext = "Weld Discontinuity"
        g.DrawString(Atext, valuefont, Brushes.Black, rect.Left + 10, LegendRect.Y)
        ApenRed.Dispose()
        LegendFont.Dispose()
        valuefont.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the symbol key on a seven-row grid: the centred Symbols title, a blank first row, then
    ''' Track, Non-Scanned Area, Plate Reference and Tank Reference. Samples sit in the right
    ''' quarter of rect and labels at the left; with a 140-high rect, rows are 20 apart and samples
    ''' are 16 high at rect.Top + 43, 63, 83 and 103.
    ''' </summary>
    Private Sub SymbolPrint(ByVal g As Graphics, ByVal rect As Rectangle)
        Dim textsize As Integer = rect.Height / 7
        Dim boxwidth As Integer = rect.Width / 4 - textsize
        Dim i As Integer = 0
        Dim Acolourclass As New ColourClass
        Dim Aplate As New SinglePlateStruct

        Dim LegendFont As New Font("arial", Convert.ToInt32(textsize / 2), FontStyle.Bold)
        Dim strFormat As New StringFormat()
        strFormat.Alignment = StringAlignment.Center
        g.DrawString("Symbols", LegendFont, Brushes.Black, rect.Left + rect.Width / 2, rect.Top, strFormat)
        Dim Symbolsrect As New Rectangle
        Symbolsrect = New Rectangle
        ' Samples start three quarters of the way across; boxwidth is a quarter of the width less
        ' one row height.
        Symbolsrect.X = rect.Left + rect.Width * 0.75

        Dim Atext As String
        Dim valuefont As New Font("arial", Convert.ToInt32(textsize / 2), FontStyle.Regular)

        For i = 1 To 5
            Dim ABrush As New SolidBrush(Color.Black)
            Select Case i
                Case 1

                Case 2
                    ' The +3 offset and a height of textsize - 4 leave a small gap above and below
                    ' each sample inside its row.
                    Symbolsrect.Y = (textsize) * i + rect.Top + 3
                    Symbolsrect.Width = boxwidth
                    Symbolsrect.Height = (textsize) - 4
                    ABrush.Color = CommonAtt.TrackColour
                    ' The track sample is filled with TrackColour only when Trackfill is on; its
                    ' black outline is drawn either way.
                    If CommonAtt.Trackfill = True Then
                        g.FillRectangle(ABrush, Symbolsrect)
                    End If
                    g.DrawRectangle(Pens.Black, Symbolsrect)
                    Atext = "Track"
                    g.DrawString(Atext, valuefont, Brushes.Black, rect.Left + 10, Symbolsrect.Y)
                Case 3  ''plate
                    Symbolsrect.Y = (textsize) * i + rect.Top + 3
                    Symbolsrect.Width = boxwidth
                    Symbolsrect.Height = (textsize) - 4
                    ABrush.Color = CommonAtt.PlateColour
                    g.FillRectangle(ABrush, Symbolsrect)
                    g.DrawRectangle(Pens.Black, Symbolsrect)
                    Atext = "Non-Scanned Area"
                    g.DrawString(Atext, valuefont, Brushes.Black, rect.Left + 10, Symbolsrect.Y)
                Case 4
                    Symbolsrect.Y = (textsize) * i + rect.Top + 3
                    Symbolsrect.Height = (textsize) - 4

                    ' Width equals height so the ellipse is a circle; the hatched brush uses
                    ' RefHatchStyle and RefColour on white and is disposed after use.
                    Symbolsrect.Width = Symbolsrect.Height
                    Dim RefBrush As New HatchBrush(CommonAtt.RefHatchStyle, CommonAtt.RefColour, Color.White)
                    g.FillEllipse(RefBrush, Symbolsrect)
                    g.DrawEllipse(Pens.Black, Symbolsrect)
                    Atext = "Plate Reference"
                    g.DrawString(Atext, valuefont, Brushes.Black, rect.Left + 10, Symbolsrect.Y)
                    RefBrush.Dispose()
                Case 5
                    Symbolsrect.Y = (textsize) * i + rect.Top + 3
                    Symbolsrect.Height = (textsize) - 4

                    Symbolsrect.Width = Symbolsrect.Height
                    Dim APen As New Pen(Color.Red, 4)
                    APen.StartCap = LineCap.ArrowAnchor
                    Dim APen2 As New Pen(Color.Red, 4)
                    APen2.EndCap = LineCap.ArrowAnchor

                    ' The two red lines form an L: the vertical line's start cap puts an arrowhead
                    ' at the top, and the horizontal line's end cap puts one at the right; they
                    ' meet near the sample's bottom-left corner.
                    g.DrawLine(APen, Symbolsrect.X, Symbolsrect.Y, Symbolsrect.X, Symbolsrect.Y + Symbolsrect.Height + 2)
                    g.DrawLine(APen2, Symbolsrect.X - 2, Symbolsrect.Bottom, Symbolsrect.X + Symbolsrect.Height, Symbolsrect.Bottom)
                    APen.Dispose()
                    APen2.Dispose()
                    Atext = "Tank Reference"
                    g.DrawString(Atext, valuefont, Brushes.Black, rect.Left + 10, Symbolsrect.Y)

                Case Else
            End Select
            ABrush.Dispose()
        Next
        LegendFont.Dispose()
        valuefont.Dispose()


    End Sub

    ''' <summary>
    ''' Uses the same seven-row grid and sample column as SymbolPrint but has no centred title. The
    ''' word Symbols is written as row 2, followed by a red Vac-Box Discontinuity box, an orange
    ''' Plate Reference circle and the Tank Datum arrows.
    ''' </summary>
    Private Sub SymbolVacPrint(ByVal g As Graphics, ByVal rect As Rectangle)
        Dim textsize As Integer = rect.Height / 7
        Dim boxwidth As Integer = rect.Width / 4 - textsize
        Dim i As Integer = 0
        Dim Acolourclass As New ColourClass
        Dim Aplate As New SinglePlateStruct


        Dim LegendFont As New Font("arial", Convert.ToInt32(textsize / 2), FontStyle.Bold)
        Dim strFormat As New StringFormat()
        strFormat.Alignment = StringAlignment.Center
        Dim Symbolsrect As New Rectangle
        Symbolsrect = New Rectangle
        Symbolsrect.X = rect.Left + rect.Width * 0.75

        Dim Atext As String
        Dim valuefont As New Font("arial", Convert.ToInt32(textsize / 2), FontStyle.Regular)

        For i = 1 To 5
            Dim ABrush As New SolidBrush(Color.Black)
            Select Case i
                Case 1

                Case 2
                    Symbolsrect.Y = (textsize) * i + rect.Top + 3
                    Symbolsrect.Width = boxwidth
                    Symbolsrect.Height = (textsize) - 4
                    Atext = "Symbols"
                    ' This heading is drawn at rect.Left, 10 units left of the other labels, in
                    ' the regular value font.
                    g.DrawString(Atext, valuefont, Brushes.Black, rect.Left, Symbolsrect.Y)

                Case 3
                    Symbolsrect.Y = (textsize) * i + rect.Top + 3
                    Symbolsrect.Width = boxwidth
                    Symbolsrect.Height = (textsize) - 4
                    ABrush.Color = Color.Red
                    g.FillRectangle(ABrush, Symbolsrect)
                    g.DrawRectangle(Pens.Black, Symbolsrect)
                    Atext = "Vac-Box Discontinuity"
                    g.DrawString(Atext, valuefont, Brushes.Black, rect.Left + 10, Symbolsrect.Y)
                Case 4
                    Symbolsrect.Y = (textsize) * i + rect.Top + 3
                    Symbolsrect.Height = (textsize) - 4

                    Symbolsrect.Width = Symbolsrect.Height
                    ABrush.Color = Color.Orange
                    g.FillEllipse(ABrush, Symbolsrect)
                    g.DrawEllipse(Pens.Black, Symbolsrect)
                    Atext = "Plate Reference"
                    g.DrawString(Atext, valuefont, Brushes.Black, rect.Left + 10, Symbolsrect.Y)
                Case 5
                    Symbolsrect.Y = (textsize) * i + rect.Top + 3
                    Symbolsrect.Height = (textsize) - 4

                    Symbolsrect.Width = Symbolsrect.Height
                    Dim APen As New Pen(Color.Red, 4)
                    APen.StartCap = LineCap.ArrowAnchor
                    Dim APen2 As New Pen(Color.Red, 4)
                    APen2.EndCap = LineCap.ArrowAnchor

                    g.DrawLine(APen, Symbolsrect.X, Symbolsrect.Y, Symbolsrect.X, Symbolsrect.Y + Symbolsrect.Height + 2)
                    g.DrawLine(APen2, Symbolsrect.X - 2, Symbolsrect.Bottom, Symbolsrect.X + Symbolsrect.Height, Symbolsrect.Bottom)
                    APen.Dispose()
                    APen2.Dispose()
                    Atext = "Tank Datum"
                    g.DrawString(Atext, valuefont, Brushes.Black, rect.Left + 10, Symbolsrect.Y)

                Case Else
            End Select
            ABrush.Dispose()
        Next
        LegendFont.Dispose()
        valuefont.Dispose()


    End Sub

    ''' <summary>
    ''' Runs once when the DocPlate job finishes, after its PrintPage call, so the assignment below
    ''' happens only after the page has been drawn.
    ''' </summary>
    Private Sub DocPlate_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles DocPlate.EndPrint
        ' save the temporary annular plate data in to annular plate data when finished. 
        SinglePlateStruct.PlateCoor = SinglePlateStruct.TempPlate
    End Sub

    ''' <summary>
    ''' Prints one landscape page. When DrawAnnularPlate is set, it draws the annular plate at
    ''' PrintAnnularIndex and its borders; otherwise it draws the plate at CommonAtt.CurrRow and
    ''' CurrPlate. HasMorePages is always False, so the job ends after this page, and
    ''' PrintPlateDefectList and the page's Landscape setting are cleared on the way out.
    ''' </summary>
    Private Sub DocPlate_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles DocPlate.PrintPage
        e.PageSettings.Landscape = True
        DocPlate.OriginAtMargins = False
        If Common.CommonAtt.DrawAnnularPlate = True Then
            PrintAnnular(e, Common.CommonAtt.PrintAnnularIndex)
            ' PrintBorder and then AnnularBorder run after the plate is drawn, so each draws over
            ' what came before it.
            PrintBorder(e, True)
            AnnularBorder(e)

        Else
            Dim irow As Integer = CommonAtt.CurrRow
            Dim iplate As Integer = CommonAtt.CurrPlate

            PrintPlate(e, irow, iplate)

        End If
        e.HasMorePages = False
        CommonAtt.PrintPlateDefectList = False
        e.PageSettings.Landscape = False
    End Sub


End Class
