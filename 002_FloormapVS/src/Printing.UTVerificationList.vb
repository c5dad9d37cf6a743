' Draws one page of a tank's UT verification list inside a PrintPage handler, either for the shell
' rows and plates or for the annular plates. Each page gets a title block, a logo, a note on how
' coordinates are measured and column headers, followed by one line per verification area. Paging
' state is kept between calls in Common.CommonAtt counters together with PlateListMorePages. When
' the page fills, the method saves its resume position in those counters and exits, and the next
' call picks up from there. When the list is finished it clears the counters and flags and sets
' DrawingPatchPlateList to True.
Imports System.Drawing.Printing


Partial Public Class Printing

#Region "Variables"



#End Region


#Region "Print UT prove up info"

    ''' <summary>
    ''' Renders a single page and then returns. ListForAnnulars selects the annular list instead of
    ''' the row/plate list. The method reads and writes shared Common.CommonAtt state, so successive
    ''' calls depend on the counters left by the previous page. Exceptions inside a plate or annular
    ''' are swallowed, and that item is skipped. An exception anywhere else ends the print job.
    ''' </summary>
    Private Sub PrintUTProveUPInfo(ByVal e As PrintPageEventArgs, ByVal ListForAnnulars As Boolean)
        Try
            ' Margin applied on every side of the page bounds; widths and heights below subtract
            ' it twice.
            Dim StartPointY As Integer = 30
            Dim StartPointX As Integer = 30

            ' Forces portrait in the page settings before Bounds is read for all layout arithmetic
            ' below.
            e.PageSettings.Landscape = False
            Dim g As Graphics = e.Graphics
            Dim TK As New TankData
            Dim Font_Regular As New Font("Arial", 9, FontStyle.Regular)
            Dim Font_Bold As New Font("Arial", 9, FontStyle.Bold)
            Dim Font_header As New Font("Arial", 14, FontStyle.Bold)
            Dim Font_TitleName As New Font("Arial", 10, FontStyle.Bold)
            Dim Font_TitleDetail As New Font("Arial", 12, FontStyle.Regular)
            Dim Font_SubTitleName As New Font("Arial", 12, FontStyle.Bold)
            Dim Brush_Regular As SolidBrush = New SolidBrush(Color.Black)
            Dim Brush_Red As SolidBrush = New SolidBrush(Color.Red)
            Dim Brush_Blue As SolidBrush = New SolidBrush(Color.Blue)

            Dim DetailBoxRec As New RectangleF

            DetailBoxRec = New RectangleF

            ' The title box is 80% of the usable width and 10% of the usable height. With bounds
            ' of 850 x 1100 that gives (850-60)*0.8 = 632 wide and (1100-60)*0.1 = 104 high.
            DetailBoxRec.Width = (((e.PageSettings.Bounds.Width - (StartPointX * 2)) * 0.8))
            DetailBoxRec.Height = (((e.PageSettings.Bounds.Height - (StartPointY * 2)) * 0.1))
            DetailBoxRec.X = StartPointX
            DetailBoxRec.Y = StartPointY

            g.DrawString("UT verification summary", Font_header, Brush_Regular, DetailBoxRec)
            ' Each title line steps down by the 14 pt header font height, even for the smaller 10
            ' pt lines, which leaves extra spacing.
            DetailBoxRec.Y = DetailBoxRec.Y + Font_header.Height
            g.DrawString(vbTab & "Tank: " & TankData.Tank.TankID, Font_TitleName, Brush_Regular, DetailBoxRec)
            DetailBoxRec.Y = DetailBoxRec.Y + Font_header.Height
            g.DrawString(vbTab & "Date: " & TankData.Tank.InspDate, Font_TitleName, Brush_Regular, DetailBoxRec)
            ' Two header heights of gap before the logo and note area.
            DetailBoxRec.Y = DetailBoxRec.Y + (Font_header.Height + Font_header.Height)

            Dim LogoBoxRec As New Rectangle
            ' The logo box starts at half the usable width and spans 40% of it, so its right edge
            ' sits at 90%. With a width of 850, X = 395 and the width is 316; the height is
            ' CInt(1040*0.07) = 73.
            LogoBoxRec.X = CInt(((e.PageSettings.Bounds.Width - (StartPointX * 2)) * 0.5))
            LogoBoxRec.Y = StartPointY + 1
            LogoBoxRec.Width = CInt(((e.PageSettings.Bounds.Width - (StartPointX * 2)) * 0.4))
            LogoBoxRec.Height = CInt(((e.PageSettings.Bounds.Height - (StartPointY * 2)) * 0.07))

            ' In preview on the first page (RunPatchListOnce False) with no tank logo, the user is
            ' asked. Cancel stores NoLogo = True. Yes calls RG.setLogo, and nothing is drawn on
            ' this page. No draws the default company logo. The NoLogo choice then governs all
            ' later pages.
            If Common.CommonAtt.PrintPreview Then
                If Not Common.CommonAtt.RunPatchListOnce Then
                    If TankData.Tank.ReportLogo Is Nothing Then
                        Select Case MsgBox("No Logo selected, Select a custom logo?" & vbCrLf & "Select cancel for no logo", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel + MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton2, "")
                            Case MsgBoxResult.Cancel
                                Common.CommonAtt.NoLogo = True
                            Case MsgBoxResult.Yes 'select logo
                                Dim RG As New ReportGenerator
                                RG.setLogo()
                                Common.CommonAtt.NoLogo = False
                            Case MsgBoxResult.No ' default logo
                                g.DrawImage(Common.CommonAtt.CompanyLogo, LogoBoxRec)
                                Common.CommonAtt.NoLogo = False
                        End Select
                    Else
                        g.DrawImage(TankData.Tank.ReportLogo, LogoBoxRec)
                        Common.CommonAtt.NoLogo = False
                    End If
                Else
                    ' Later pages reuse the stored NoLogo choice without prompting. A
                    ' tank-specific ReportLogo wins over the company logo.
                    If Not Common.CommonAtt.NoLogo Then
                        If TankData.Tank.ReportLogo Is Nothing Then
                            g.DrawImage(Common.CommonAtt.CompanyLogo, LogoBoxRec)
                        Else
                            g.DrawImage(TankData.Tank.ReportLogo, LogoBoxRec)
                        End If
                    End If
                End If
            Else
                ' Outside preview the same rule applies: skip when NoLogo, otherwise prefer the
                ' tank logo.
                If Not Common.CommonAtt.NoLogo Then
                    If TankData.Tank.ReportLogo Is Nothing Then
                        g.DrawImage(Common.CommonAtt.CompanyLogo, LogoBoxRec)
                    Else
                        g.DrawImage(TankData.Tank.ReportLogo, LogoBoxRec)
                    End If
                End If
            End If
            ' Resets the box to full title size, placed 10 units below the logo bottom, for the
            ' measurement note.
            DetailBoxRec.Width = (((e.PageSettings.Bounds.Width - (StartPointX * 2)) * 0.8))
            DetailBoxRec.Height = (((e.PageSettings.Bounds.Height - (StartPointY * 2)) * 0.1))
            DetailBoxRec.X = StartPointX
            DetailBoxRec.Y = LogoBoxRec.Bottom + 10


            ' MeasurePatchPlateCentre decides both this note (red for centre, blue for top-left)
            ' and the half-size shift applied to every coordinate further down, so the two always
            ' agree.
            If Common.CommonAtt.MeasurePatchPlateCentre Then
                g.DrawString("All X and Y coordinates are taken perpendicular from the plate reference to the CENTRE of the verification area concerened.", Font_Bold, Brush_Red, DetailBoxRec)
            Else
                g.DrawString("All X and Y coordinates are taken perpendicular from the plate reference to the TOP-LEFT corner of the verification area concerened.  See each plate illustration for further details", Font_Bold, Brush_Blue, DetailBoxRec)
            End If

            ' After the first page these flags route later pages into the preview branch that
            ' reuses NoLogo, so the prompt appears at most once. Both are cleared only when the
            ' list completes.
            Common.CommonAtt.PrintPreview = True
            Common.CommonAtt.RunPatchListOnce = True

            ' Its Y is advanced in step with each drawn row height and gap below.
            Dim PatchListRec As New RectangleF
            PatchListRec.X = 40 + StartPointX
            PatchListRec.Y = DetailBoxRec.Bottom + 40 + StartPointY
            PatchListRec.Width = ((e.PageSettings.Bounds.Width - (StartPointX * 2)) * 0.9)
            PatchListRec.Height = e.PageSettings.Bounds.Height - (StartPointY * 2) - DetailBoxRec.Bottom

            Dim FontCharactersHeight As Integer = Font_Bold.Height
            ' The usable width is split into 140 units, and every column width below is a count of
            ' these units. With 790 usable, one unit is about 5.64, so the 22-unit plate reference
            ' column is about 124 wide. The plate header columns add up to 134 units.
            Dim ColumnWidth As Single = ((e.PageSettings.Bounds.Size.Width - (StartPointX * 2)) / 140)
            Dim WidthRow_Plate As Single = 14
            Dim WidthPlateRef As Single = 22
            Dim WidthXY As Single = 15
            Dim WidthLH As Single = 15
            Dim WidthComment As Single = 16
            Dim WidthDate As Single = 16
            Dim WidthWall As Single = 20


            ' Headers are pulled up to four bold lines plus 2 above the note box bottom. Annular
            ' headers are two lines tall. Plate headers get three lines so the stacked
            ' Row/Plate/Index caption fits.
            If ListForAnnulars Then
                DetailBoxRec.Y = DetailBoxRec.Bottom - (Font_Bold.Height * 4) - 2
                DetailBoxRec.X = StartPointX
                DetailBoxRec.Height = Font_Bold.Height * 2
                g.DrawString("Annular", Font_Bold, Brush_Regular, DetailBoxRec)
                DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthRow_Plate)
                DetailBoxRec.Width = (ColumnWidth * WidthRow_Plate)
                DetailBoxRec.Width = ColumnWidth * WidthPlateRef
                g.DrawString("Plate Ref.", Font_Bold, Brush_Regular, DetailBoxRec)
                DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthPlateRef)
            Else
                DetailBoxRec.Y = DetailBoxRec.Bottom - (Font_Bold.Height * 4) - 2
                DetailBoxRec.X = StartPointX
                DetailBoxRec.Height = Font_Bold.Height * 3
                ' The first column follows the tank's numbering mode. For Boolean flags the ElseIf
                ' reduces to RowPlateNumbering being False, whatever RowPlateRasterText is. The
                ' same three-way test picks each data row's first cell, so header and rows stay
                ' matched.
                If TankData.Tank.RowPlateCUSTOMText Then
                    g.DrawString("Plate ID", Font_Bold, Brush_Regular, DetailBoxRec)
                    DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthRow_Plate)
                    DetailBoxRec.Width = (ColumnWidth * WidthRow_Plate)
                ElseIf (TankData.Tank.RowPlateRasterText And TankData.Tank.RowPlateNumbering = False) Or (TankData.Tank.RowPlateRasterText = False And Not TankData.Tank.RowPlateNumbering) Then
                    g.DrawString("Plate Number", Font_Bold, Brush_Regular, DetailBoxRec)
                    DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthRow_Plate)
                    DetailBoxRec.Width = (ColumnWidth * WidthRow_Plate)
                Else
                    DetailBoxRec.Width = ColumnWidth * WidthRow_Plate
                    g.DrawString("Row/" & vbCrLf & "Plate/" & vbCrLf & "Index", Font_Bold, Brush_Regular, DetailBoxRec)
                    DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthRow_Plate)
                End If

                DetailBoxRec.Width = ColumnWidth * WidthPlateRef
                g.DrawString("Plate Ref.", Font_Bold, Brush_Regular, DetailBoxRec)
                DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthPlateRef)
            End If

            ' Stored values are treated as millimetres. The inch headers pair with MMtoInch
            ' conversion applied only when the values are printed.
            If Not Common.CommonAtt.ToInches Then
                DetailBoxRec.Width = (ColumnWidth * WidthXY)
                g.DrawString("X, Y (mm)", Font_Bold, Brush_Regular, DetailBoxRec)
                DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthXY)

                DetailBoxRec.Width = (ColumnWidth * WidthLH)
                g.DrawString("Length, Width (mm)", Font_Bold, Brush_Regular, DetailBoxRec)
                DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthLH)
            Else
                DetailBoxRec.Width = (ColumnWidth * WidthXY)
                g.DrawString("X, Y (in)", Font_Bold, Brush_Regular, DetailBoxRec)
                DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthXY)

                DetailBoxRec.Width = (ColumnWidth * WidthLH)
                g.DrawString("Length, Width(in)", Font_Bold, Brush_Regular, DetailBoxRec)
                DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthLH)
            End If


            DetailBoxRec.Width = (ColumnWidth * WidthComment)
            g.DrawString("Comment", Font_Bold, Brush_Regular, DetailBoxRec)
            DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthComment)


            DetailBoxRec.Width = (ColumnWidth * WidthDate)
            g.DrawString("Date Added", Font_Bold, Brush_Regular, DetailBoxRec)
            DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthDate)


            DetailBoxRec.Width = (ColumnWidth * WidthWall)
            g.DrawString("Remaining Wall/ " & vbCrLf & "Measured Depth", Font_Bold, Brush_Regular, DetailBoxRec)
            DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthWall)

            DetailBoxRec.Width = (ColumnWidth * WidthDate)
            g.DrawString("Date Modified", Font_Bold, Brush_Regular, DetailBoxRec)
            DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthDate)


            ' Drops below the header block (its height plus one line) and rules a line across the
            ' full page width at that Y.
            DetailBoxRec.Y = DetailBoxRec.Y + (DetailBoxRec.Height + FontCharactersHeight)
            g.DrawLine(Pens.Black, 0, DetailBoxRec.Top, e.PageSettings.Bounds.Width, DetailBoxRec.Top)

            ' Last valid index of the Row array, used as the inclusive upper bound of the row
            ' loop.
            Dim TotalNoOfRows As Integer = TankData.Tank.Row.Length - 1
            Dim TotalNoOfPlates As Integer
            Dim TotalNoOfUTProveUpAreas As Integer
            Dim i As Integer
            Dim pl As Integer
            Dim k As Integer
            Dim TOJ As New UTProveUP

            ' Data lines are one bold-font height tall by default; wrapped comments can make a row
            ' taller further down.
            DetailBoxRec.Height = Font_Bold.Height

            If Not ListForAnnulars Then

                ' Resumes at the saved row. The saved PlateCount applies only to that first
                ' resumed row, because it is zeroed after each row.
                For i = Common.CommonAtt.RowCount To TotalNoOfRows
                    TotalNoOfPlates = TankData.Tank.Row(i).Plates.Length - 1

                    For pl = Common.CommonAtt.PlateCount To TotalNoOfPlates
                        ' Any exception while handling a plate abandons the rest of that plate
                        ' silently and continues with the next plate.
                        Try
                            If TankData.Tank.Row(i).Plates(pl).UTProveUp IsNot Nothing Then
                                TotalNoOfUTProveUpAreas = TankData.Tank.Row(i).Plates(pl).UTProveUp.Length

                                If TotalNoOfUTProveUpAreas >= 1 Then
                                    ' With PatchCount 0 the first area printed is index 1, and
                                    ' index 0 is not listed. On a page break PatchCount stores the
                                    ' k just printed, so the next page continues at k+1 without
                                    ' repeating it.
                                    For k = Common.CommonAtt.PatchCount + 1 To TotalNoOfUTProveUpAreas - 1
                                        ' Rounds to the nearest 10 using Math.Round's default
                                        ' round-half-to-even. A width of 47 becomes 50, 25 becomes
                                        ' 20 and 26 becomes 30. Any size of 5 or less becomes 0,
                                        ' and such an area is neither counted nor printed.
                                        Dim RoundedWidth As Integer = CInt(Math.Round(Math.Round((TankData.Tank.Row(i).Plates(pl).UTProveUp(k).Rect.Width) / 10, 0) * 10, 0))
                                        Dim RoundedHeight As Integer = CInt(Math.Round(Math.Round((TankData.Tank.Row(i).Plates(pl).UTProveUp(k).Rect.Height) / 10, 0) * 10, 0))
                                        If RoundedWidth > 0 And RoundedHeight > 0 Then
                                            ' Running total of listed areas across pages; it is
                                            ' reset to 0 when the list completes.
                                            Common.CommonAtt.TotalNoOfPatches += 1

                                            DetailBoxRec.X = StartPointX
                                            ' Each row first steps down one line and then writes
                                            ' the first cell in the same numbering mode as the
                                            ' header. In row/plate/index mode, row and plate are
                                            ' shown 1-based and k as stored, for example i=0,
                                            ' pl=2, k=1 gives "1/3/1".
                                            If TankData.Tank.RowPlateCUSTOMText Then 'using custom numbering 
                                                DetailBoxRec.Y = DetailBoxRec.Y + FontCharactersHeight
                                                g.DrawString(TankData.Tank.Row(i).Plates(pl).CustomNumbering, Font_Regular, Brush_Regular, DetailBoxRec)
                                                DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthRow_Plate)
                                            ElseIf (TankData.Tank.RowPlateRasterText And TankData.Tank.RowPlateNumbering = False) Or (TankData.Tank.RowPlateRasterText = False And Not TankData.Tank.RowPlateNumbering) Then 'using  plate numbering versus row  plate
                                                DetailBoxRec.Y = DetailBoxRec.Y + FontCharactersHeight
                                                ' RowPlateToNumber is given 1-based row and plate
                                                ' numbers.
                                                g.DrawString(RowPlateNumberingClass.RowPlateToNumber(i + 1, pl + 1), Font_Regular, Brush_Regular, DetailBoxRec)
                                                DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthRow_Plate)
                                            Else
                                                DetailBoxRec.Y = DetailBoxRec.Y + FontCharactersHeight
                                                g.DrawString(i + 1 & "/" & pl + 1 & "/" & k, Font_Regular, Brush_Regular, DetailBoxRec)
                                                DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthRow_Plate)
                                            End If

                                            ' Two-letter datum codes are spelled out; any other
                                            ' value is printed unchanged.
                                            Dim TransferString As String = TankData.Tank.Row(i).Plates(pl).TankDatum
                                            Select Case TransferString
                                                Case "BR"
                                                    TransferString = "Bottom-Right"
                                                Case "BL"
                                                    TransferString = "Bottom-Left"
                                                Case "TL"
                                                    TransferString = "Top-Left"
                                                Case "TR"
                                                    TransferString = "Top-Right"
                                            End Select
                                            g.DrawString(TransferString, Font_Regular, Brush_Regular, DetailBoxRec)
                                            DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthPlateRef)

                                            ' TOJ gives the area's offsets from the plate's datum
                                            ' corner, from the row, plate, area index and datum
                                            ' code.
                                            Dim x As Double = TOJ.DistanceFromRefX(i, pl, k, TankData.Tank.Row(i).Plates(pl).TankDatum)
                                            Dim y As Double = TOJ.DistanceFromRefY(i, pl, k, TankData.Tank.Row(i).Plates(pl).TankDatum)

                                            ' For centre measurement, half the area's width and
                                            ' height is added or subtracted depending on the datum
                                            ' corner. With datum TL, x = 100 and a width of 40
                                            ' give x = 120; with BR, the same values give x = 80.
                                            If Common.CommonAtt.MeasurePatchPlateCentre Then
                                                Select Case TankData.Tank.Row(i).Plates(pl).TankDatum
                                                    Case "BR"
                                                        x = x - (TankData.Tank.Row(i).Plates(pl).UTProveUp(k).Rect.Width / 2)
                                                        y = y - (TankData.Tank.Row(i).Plates(pl).UTProveUp(k).Rect.Height / 2)
                                                    Case "BL"
                                                        x = x + (TankData.Tank.Row(i).Plates(pl).UTProveUp(k).Rect.Width / 2)
                                                        y = y - (TankData.Tank.Row(i).Plates(pl).UTProveUp(k).Rect.Height / 2)
                                                    Case "TL"
                                                        x = x + (TankData.Tank.Row(i).Plates(pl).UTProveUp(k).Rect.Width / 2)
                                                        y = y + (TankData.Tank.Row(i).Plates(pl).UTProveUp(k).Rect.Height / 2)
                                                    Case "TR"
                                                        x = x - (TankData.Tank.Row(i).Plates(pl).UTProveUp(k).Rect.Width / 2)
                                                        y = y + (TankData.Tank.Row(i).Plates(pl).UTProveUp(k).Rect.Height / 2)
                                                End Select
                                            End If

                                            ' Coordinates are rounded to whole millimetres. The
                                            ' size column prints height first and then width, each
                                            ' rounded to the nearest 10 exactly as in the
                                            ' visibility test above.
                                            If Not Common.CommonAtt.ToInches Then
                                                g.DrawString(Math.Round(x, 0) & ", " & Math.Round(y, 0), Font_Regular, Brush_Regular, DetailBoxRec)
                                                DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthXY)

                                                TransferString = Math.Round(Math.Round((TankData.Tank.Row(i).Plates(pl).UTProveUp(k).Rect.Height) / 10, 0) * 10, 0)
                                                TransferString = TransferString & ", " & Math.Round(Math.Round((TankData.Tank.Row(i).Plates(pl).UTProveUp(k).Rect.Width) / 10, 0) * 10, 0)
                                                g.DrawString(TransferString, Font_Regular, Brush_Regular, DetailBoxRec)
                                                DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthLH)
                                            Else
                                                ' In inches, coordinates and sizes are each
                                                ' converted and rounded to one decimal place,
                                                ' without the rounding to tens used in the
                                                ' millimetre branch.
                                                g.DrawString(Math.Round(Forms.FormParent.MMtoInch(CSng(x)), 1) & ", " & Math.Round(Forms.FormParent.MMtoInch(CSng(y)), 1), Font_Regular, Brush_Regular, DetailBoxRec)
                                                DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthXY)

                                                TransferString = Math.Round(Forms.FormParent.MMtoInch(TankData.Tank.Row(i).Plates(pl).UTProveUp(k).Rect.Height), 1)
                                                TransferString = TransferString & ", " & Math.Round(Forms.FormParent.MMtoInch(TankData.Tank.Row(i).Plates(pl).UTProveUp(k).Rect.Width), 1)
                                                g.DrawString(TransferString, Font_Regular, Brush_Regular, DetailBoxRec)
                                                DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthLH)
                                            End If

                                            'comment, datae added, datemodified
                                            TransferString = TankData.Tank.Row(i).Plates(pl).UTProveUp(k).Comment
                                            ' Measures the comment wrapped to the column width
                                            ' less 5. The box takes the measured height, so a
                                            ' wrapped comment can extend below the row and push
                                            ' the next row down.
                                            Dim MeasureStringSize As SizeF
                                            Dim StringFormat As New StringFormat()
                                            StringFormat.Trimming = StringTrimming.None
                                            StringFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
                                            MeasureStringSize = g.MeasureString(TransferString, Font_Regular, CInt(ColumnWidth * WidthComment - 5), StringFormat)
                                            Dim COmmentRecBox As New RectangleF
                                            COmmentRecBox.X = DetailBoxRec.X
                                            COmmentRecBox.Y = DetailBoxRec.Y
                                            COmmentRecBox.Height = MeasureStringSize.Height
                                            COmmentRecBox.Width = ColumnWidth * WidthComment
                                            g.DrawString(TransferString, Font_Regular, Brush_Regular, COmmentRecBox)


                                            g.Flush()


                                            DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthComment)
                                            ' Only DateAddedRec.Bottom is used, to place the
                                            ' underline about one line below the row top. With a
                                            ' line height of 15 and row Y of 300, Y becomes 301
                                            ' and Bottom becomes 314.
                                            Dim DateAddedRec As New Rectangle
                                            DateAddedRec.Width = FontCharactersHeight
                                            DateAddedRec.Height = FontCharactersHeight - 2
                                            DateAddedRec.Y = CInt(DetailBoxRec.Y + 1)
                                            DateAddedRec.X = CInt(DetailBoxRec.X + WidthWall)
                                            TransferString = TankData.Tank.Row(i).Plates(pl).UTProveUp(k).DateAdded.ToShortDateString
                                            g.DrawString(TransferString, Font_Regular, Brush_Regular, DetailBoxRec)
                                            g.Flush()

                                            DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthDate)
                                            ' The wall column gets only this underline across its
                                            ' WidthWall units; no value is drawn in it.
                                            Dim UnderlineStart As New Point(CInt(DetailBoxRec.X), DateAddedRec.Bottom)
                                            Dim UnderlineEnd As New Point(CInt(DetailBoxRec.X + (ColumnWidth * WidthWall)), DateAddedRec.Bottom)
                                            g.DrawLine(Pens.Black, UnderlineStart, UnderlineEnd)
                                            DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthWall)

                                            ' Small 2-unit offset before the Date Modified text.
                                            DetailBoxRec.X = DetailBoxRec.X + 2
                                            ' Year 1 is the default DateTime value, which is shown
                                            ' as "Not validated".
                                            If TankData.Tank.Row(i).Plates(pl).UTProveUp(k).DateModified.Year <> 1 Then
                                                TransferString = TankData.Tank.Row(i).Plates(pl).UTProveUp(k).DateModified.ToShortDateString
                                            Else
                                                TransferString = "Not validated"
                                            End If
                                            g.DrawString(TransferString, Font_Regular, Brush_Regular, DetailBoxRec)
                                            DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthDate)
                                            g.Flush()

                                            ' Row height rule: when the comment box is taller than
                                            ' one line, the excess is added here, and the next
                                            ' row's own one-line step supplies the rest. A comment
                                            ' 45 high with a line height of 15 adds 30 here and 15
                                            ' at the next row, 45 in total.
                                            If FontCharactersHeight < COmmentRecBox.Height Then
                                                PatchListRec.Y = PatchListRec.Y + (COmmentRecBox.Height - FontCharactersHeight)
                                                DetailBoxRec.Y = DetailBoxRec.Y + (COmmentRecBox.Height - FontCharactersHeight)
                                            Else
                                                PatchListRec.Y = PatchListRec.Y + FontCharactersHeight
                                            End If

                                            ' The page is full when fewer than eight lines remain
                                            ' above the bottom bound minus 60. The current row,
                                            ' plate and area index are saved for the next call,
                                            ' more pages are flagged, and the page number is drawn
                                            ' before leaving.
                                            If DetailBoxRec.Y + (FontCharactersHeight * 8) >= e.PageSettings.Bounds.Bottom - (2 * StartPointY) Then
                                                'no more space
                                                Common.CommonAtt.RowCount = i
                                                Common.CommonAtt.PlateCount = pl
                                                Common.CommonAtt.PatchCount = k
                                                PlateListMorePages = True
                                                PrintPageNumber(g, e, Location.Top_Right)
                                                Exit Sub
                                            End If
                                        End If
                                    Next

                                    ' Two-line gap after each plate that has any area entries,
                                    ' even if all of them were too small to print.
                                    If TotalNoOfUTProveUpAreas >= 1 Then
                                        DetailBoxRec.Y = DetailBoxRec.Y + FontCharactersHeight 'leave two line gaps
                                        DetailBoxRec.Y = DetailBoxRec.Y + FontCharactersHeight
                                        PatchListRec.Y = PatchListRec.Y + FontCharactersHeight 'leave two line gaps
                                        PatchListRec.Y = PatchListRec.Y + FontCharactersHeight
                                    End If
                                    ' Checks again after the gap. Here k is one past the last
                                    ' index once the loop has run, for example 3 for a plate with
                                    ' three areas. On resume the loop from 4 to 2 runs zero times,
                                    ' so none of that plate's areas repeat.
                                    If DetailBoxRec.Y + (FontCharactersHeight * 8) >= e.PageSettings.Bounds.Bottom - (2 * StartPointY) Then
                                        'no more space
                                        Common.CommonAtt.RowCount = i
                                        Common.CommonAtt.PlateCount = pl
                                        Common.CommonAtt.PatchCount = k
                                        PlateListMorePages = True
                                        PrintPageNumber(g, e, Location.Top_Right)
                                        Exit Sub
                                    End If
                                End If
                            End If
                            ' Zeroing the saved index means every following plate starts at area
                            ' 1.
                            Common.CommonAtt.PatchCount = 0
                            k = 0
                        Catch ex As Exception

                        End Try
                    Next

                    ' Every later row starts at plate 0; only the resumed row honours the saved
                    ' plate.
                    Common.CommonAtt.PlateCount = 0
                    pl = 0

                Next

                ' After all rows, a negative AnnularCount ends the list with DrawingPatchPlateList
                ' and PlateListMorePages False. This skips the full reset at the end of the
                ' method.
                If Common.CommonAtt.AnnularCount < 0 Then
                    'no more space
                    Common.CommonAtt.RowCount = i
                    Common.CommonAtt.PlateCount = pl
                    Common.CommonAtt.PatchCount = k
                    DrawingPatchPlateList = False
                    PlateListMorePages = False
                    PrintPageNumber(g, e, Location.Top_Right)
                    Exit Sub
                End If
            Else
                Try
                    ' A failure here, such as a missing annular collection, silently ends the
                    ' annular list and falls through to the final reset.
                    Dim TotalNumberOfannulars As Integer = TankData.Annular_tracks.Annular.Length - 1
                    DetailBoxRec.X = StartPointX
                    ' The annular list keeps its own resume counters, AnnularCount and
                    ' AnnularPatchCount, so the plate area counter is simply zeroed.
                    Common.CommonAtt.PatchCount = 0

                    ' Every annular page starts its rows two lines below the header rule.
                    DetailBoxRec.Y = DetailBoxRec.Y + FontCharactersHeight 'leave two line gaps
                    DetailBoxRec.Y = DetailBoxRec.Y + FontCharactersHeight 'leave two line gaps
                    PatchListRec.Y = PatchListRec.Y + FontCharactersHeight 'leave two line gaps
                    PatchListRec.Y = PatchListRec.Y + FontCharactersHeight  'leave two line gaps
                    ' Resumes at the saved annular. Unlike the plate list, the area loop starts
                    ' exactly at AnnularPatchCount, index 0 on a fresh start, which is why page
                    ' breaks here save k+1.
                    For pl = Common.CommonAtt.AnnularCount To TotalNumberOfannulars
                        Try
                            If TankData.Annular_tracks.Annular(pl).UTProveUp IsNot Nothing Then
                                TotalNoOfUTProveUpAreas = TankData.Annular_tracks.Annular(pl).UTProveUp.Length
                                If TotalNoOfUTProveUpAreas > 0 Then
                                    For k = Common.CommonAtt.AnnularPatchCount To TotalNoOfUTProveUpAreas - 1
                                        ' Annular areas are filtered on raw size above zero rather
                                        ' than on the rounded size. An area 3 mm high is listed,
                                        ' and its size column shows 0 because 0.3 rounds to 0.
                                        If TankData.Annular_tracks.Annular(pl).UTProveUp(k).Rect.Height > 0 And TankData.Annular_tracks.Annular(pl).UTProveUp(k).Rect.Width > 0 Then
                                            Common.CommonAtt.TotalNoOfPatches += 1
                                            DetailBoxRec.Y = DetailBoxRec.Y + FontCharactersHeight
                                            DetailBoxRec.X = StartPointX
                                            ' 1-based annular number with the stored area index:
                                            ' annular 0, area 2 prints "1/2".
                                            Dim TransferString As String = (pl + 1) & "/" & k
                                            g.DrawString(TransferString, Font_Regular, Brush_Regular, DetailBoxRec)
                                            DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthRow_Plate)

                                            ' Any start corner other than Bottom_Left is labelled
                                            ' Bottom-Right.
                                            If TankData.Annular_tracks.Annular(pl).StartCorner = Location.Bottom_Left Then
                                                TransferString = "Bottom-Left"
                                            Else
                                                TransferString = "Bottom-Right"
                                            End If
                                            g.DrawString(TransferString, Font_Regular, Brush_Regular, DetailBoxRec)
                                            DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthPlateRef)


                                            ' x is the rectangle's X and y is its bottom edge (Y
                                            ' plus Height). With Y = 200 and Height = 50, y is
                                            ' 250; with centre measurement on, y drops by 25 to
                                            ' 225 and x gains half the width.
                                            Dim x As Double = TankData.Annular_tracks.Annular(pl).UTProveUp(k).Rect.X
                                            Dim y As Double = TankData.Annular_tracks.Annular(pl).UTProveUp(k).Rect.Y + TankData.Annular_tracks.Annular(pl).UTProveUp(k).Rect.Height
                                            If Common.CommonAtt.MeasurePatchPlateCentre Then
                                                x += TankData.Annular_tracks.Annular(pl).UTProveUp(k).Rect.Width / 2
                                                y -= TankData.Annular_tracks.Annular(pl).UTProveUp(k).Rect.Height / 2
                                            End If

                                            If Not Common.CommonAtt.ToInches Then
                                                TransferString = Math.Round(x, 0) & ", " & Math.Round(y, 0)
                                                g.DrawString(TransferString, Font_Regular, Brush_Regular, DetailBoxRec)
                                                DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthXY)

                                                ' Same rounding to tens as the plate list, converted
                                                ' to Integer for display.
                                                TransferString = CInt(Math.Round(Math.Round((TankData.Annular_tracks.Annular(pl).UTProveUp(k).Rect.Height) / 10, 0) * 10, 0)) & ", " & CInt(Math.Round(Math.Round((TankData.Annular_tracks.Annular(pl).UTProveUp(k).Rect.Width) / 10, 0) * 10, 0))
                                                g.DrawString(TransferString, Font_Regular, Brush_Regular, DetailBoxRec)
                                                DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthLH)
                                            Else
                                                TransferString = Math.Round(Forms.FormParent.MMtoInch(CSng(x)), 1) & ", " & Math.Round(Forms.FormParent.MMtoInch(CSng(y)), 1)
                                                g.DrawString(TransferString, Font_Regular, Brush_Regular, DetailBoxRec)
                                                DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthXY)

                                                TransferString = Math.Round(Forms.FormParent.MMtoInch(TankData.Annular_tracks.Annular(pl).UTProveUp(k).Rect.Height), 1) & ", " & Math.Round(Forms.FormParent.MMtoInch(TankData.Annular_tracks.Annular(pl).UTProveUp(k).Rect.Width), 1)
                                                g.DrawString(TransferString, Font_Regular, Brush_Regular, DetailBoxRec)
                                                DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthLH)
                                            End If

                                            'comment, datae added, datemodified
                                            TransferString = If(TankData.Annular_tracks.Annular(pl).UTProveUp(k).Comment, String.Empty)
                                            ' Trailing spaces are included in measurement, and
                                            ' trimming is disabled.
                                            Dim MeasureStringSize As SizeF
                                            Dim StringFormat As New StringFormat()
                                            StringFormat.Trimming = StringTrimming.None
                                            StringFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces

                                            ' The comment is split on carriage returns. A Nothing
                                            ' comment is read as empty above.
                                            Dim StringArray() As String = TransferString.Split(vbCr)
                                            Dim LongestWidth As Single = 0
                                            For Each line As String In StringArray
                                                MeasureStringSize = g.MeasureString(TransferString, Font_Regular, New PointF(0, 0), StringFormat)
                                                If MeasureStringSize.Width > LongestWidth Then
                                                    LongestWidth = MeasureStringSize.Width
                                                End If
                                            Next
                                            Dim COmmentRecBox As New RectangleF
                                            COmmentRecBox.X = DetailBoxRec.X
                                            COmmentRecBox.Y = DetailBoxRec.Y
                                            ' The estimated wrapped line count is the measured
                                            ' width divided by the comment column width, rounded
                                            ' up, multiplied by one line per split part. A width
                                            ' of 250 in a 90-wide column gives 3; with 2 parts and
                                            ' a line height of 15 the box is 90 high. A zero width
                                            ' gives a zero height.
                                            Dim NumberOfLinesUsed As Single = Math.Ceiling(LongestWidth / (ColumnWidth * WidthComment))
                                            COmmentRecBox.Height = NumberOfLinesUsed * (FontCharactersHeight * StringArray.Length)
                                            COmmentRecBox.Width = ColumnWidth * WidthComment
                                            g.DrawString(TransferString, Font_Regular, Brush_Regular, COmmentRecBox)


                                            g.Flush()


                                            DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthComment)
                                            ' As in the plate list, only the bottom of this
                                            ' rectangle is used, to place the underline.
                                            Dim DateAddedRec As New Rectangle
                                            DateAddedRec.Width = FontCharactersHeight
                                            DateAddedRec.Height = FontCharactersHeight - 2
                                            DateAddedRec.Y = CInt(DetailBoxRec.Y + 1)
                                            DateAddedRec.X = CInt(DetailBoxRec.X + WidthWall)
                                            TransferString = TankData.Annular_tracks.Annular(pl).UTProveUp(k).DateAdded.ToShortDateString
                                            g.DrawString(TransferString, Font_Regular, Brush_Regular, DetailBoxRec)
                                            g.Flush()

                                            DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthDate)
                                            Dim UnderlineStart As New Point(CInt(DetailBoxRec.X), DateAddedRec.Bottom)
                                            Dim UnderlineEnd As New Point(CInt(DetailBoxRec.X + (ColumnWidth * WidthWall)), DateAddedRec.Bottom)
                                            g.DrawLine(Pens.Black, UnderlineStart, UnderlineEnd)
                                            DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthWall)

                                            DetailBoxRec.X = DetailBoxRec.X + 2
                                            ' A default DateTime (year 1) means the area was never
                                            ' modified and is shown as "Not validated".
                                            If TankData.Annular_tracks.Annular(pl).UTProveUp(k).DateModified.Year <> 1 Then
                                                TransferString = TankData.Annular_tracks.Annular(pl).UTProveUp(k).DateModified.ToShortDateString
                                            Else
                                                TransferString = "Not validated"
                                            End If
                                            g.DrawString(TransferString, Font_Regular, Brush_Regular, DetailBoxRec)
                                            DetailBoxRec.X = DetailBoxRec.X + (ColumnWidth * WidthDate)
                                            g.Flush()

                                            ' Same height rule as the plate list: only the excess
                                            ' over one line is added here.
                                            If FontCharactersHeight < COmmentRecBox.Height Then
                                                PatchListRec.Y = PatchListRec.Y + (COmmentRecBox.Height - FontCharactersHeight)
                                                DetailBoxRec.Y = DetailBoxRec.Y + (COmmentRecBox.Height - FontCharactersHeight)
                                            Else
                                                PatchListRec.Y = PatchListRec.Y + FontCharactersHeight
                                            End If

                                            ' Saves k+1 so the next page starts at the area after
                                            ' the one just drawn, because this loop starts at
                                            ' AnnularPatchCount itself.
                                            If DetailBoxRec.Y + (FontCharactersHeight * 8) >= e.PageSettings.Bounds.Bottom - (2 * StartPointY) Then
                                                'no more space
                                                Common.CommonAtt.AnnularCount = pl
                                                Common.CommonAtt.AnnularPatchCount = k + 1
                                                PrintPageNumber(g, e, Location.Top_Right)
                                                PlateListMorePages = True
                                                Exit Sub
                                            End If
                                        End If
                                    Next

                                    ' Two-line gap after every annular that has area entries.
                                    DetailBoxRec.Y = DetailBoxRec.Y + FontCharactersHeight 'leave two line gaps
                                    DetailBoxRec.Y = DetailBoxRec.Y + FontCharactersHeight 'leave two line gaps

                                    PatchListRec.Y = PatchListRec.Y + FontCharactersHeight 'leave two line gaps
                                    PatchListRec.Y = PatchListRec.Y + FontCharactersHeight

                                    ' Here k is one past the last index, so the saved k+1 lies
                                    ' beyond the end. On resume that annular's area loop runs zero
                                    ' times; for example, 3 areas save 4, and the loop from 4 to 2
                                    ' is skipped.
                                    If DetailBoxRec.Y + (FontCharactersHeight * 8) >= e.PageSettings.Bounds.Bottom - (2 * StartPointY) Then
                                        'no more space
                                        Common.CommonAtt.AnnularCount = pl
                                        Common.CommonAtt.AnnularPatchCount = k + 1
                                        PlateListMorePages = True
                                        PrintPageNumber(g, e, Location.Top_Right)
                                        Exit Sub
                                    End If

                                    ' Each following annular starts at area 0.
                                    k = 0

                                    Common.CommonAtt.AnnularPatchCount = k

                                    DetailBoxRec.X = StartPointX
                                End If
                            End If
                            ' Also reached when an annular has no area array, keeping the next
                            ' annular's start at 0.
                            k = 0
                            Common.CommonAtt.AnnularPatchCount = k
                        Catch ex As Exception

                        End Try
                    Next
                Catch ex As Exception

                End Try
            End If

            ' The list is complete: all row, plate and area counters and the preview and logo
            ' flags are cleared, so a later print starts from the beginning and prompts for a logo
            ' again.
            AllInfo = False


            PlateListMorePages = False
            Common.CommonAtt.TotalNoOfPatches = 0
            Common.CommonAtt.RunPatchListOnce = False
            Common.CommonAtt.PrintPreview = False
            Common.CommonAtt.PatchCount = 0
            Common.CommonAtt.PlateCount = 0
            Common.CommonAtt.RowCount = 0
            k = 0
            Common.CommonAtt.AnnularPatchCount = k
            pl = 0
            i = 0

            ' Signals that the list has finished drawing, then stamps the page number at top
            ' right.
            DrawingPatchPlateList = True
            PrintPageNumber(g, e, Location.Top_Right)


        Catch ex As Exception
            ' Any unexpected error stops the print job after this page.
            e.HasMorePages = False

        End Try
    End Sub

#End Region

End Class
