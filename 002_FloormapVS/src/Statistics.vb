' Counts defects by their percentage loss into eight 10% bands, from 20% up to 100%, and draws
' them as a bar chart for the whole tank floor, one plate or one annular ring. A counting routine
' fills either the eight private counters or the band fields of Tank.Stats. It then raises
' GetPlateStats so that a Bar overload reads those counters instead of Tank.Stats plus annular
' counts. Bar scales the bars to the largest count and draws the axes, the labels and a title
' built from RowTitle, PlateTitle and AnnularTitle. The private Bar renders into a bitmap kept in
' the shared Graph field and in the PictureBox image, while the public Bar paints onto a Graphics
' the caller supplies. The STATSFill routines rebuild the row, plate and annular combo boxes on
' FormParent with 1-based numbers.
Imports System.Math
Imports System.Drawing.Drawing2D
''' <summary>
''' The counters and title fields carry state from a counting routine into the Bar call that follows
''' it, so the two must run back to back on the same instance. Graph and StatisticsDimensions are
''' Shared, so whichever instance drew last overwrites them.
''' </summary>
Public Class Statistics
    ''' <summary>
    ''' The private Bar rebuilds this with nine elements and fills only the eight bar slots, 0 to 7.
    ''' See Bar for what each element holds.
    ''' </summary>
    Public Shared StatisticsDimensions() As Rectangle
    ''' <summary>
    ''' Holds the last chart the private Bar rendered. ShowTank paints it onto the control, and the
    ''' next render disposes the previous bitmap.
    ''' </summary>
    Public Shared Graph As Bitmap
    ''' <summary>
    ''' Per-band defect counts for a single plate or annular ring. S2030 holds losses 20 to 29, and
    ''' so on up to S90100, which holds 90 to 100 inclusive. Each counting routine zeroes them
    ''' before it starts.
    ''' </summary>
    Private S2030, S3040, S4050, S5060, S6070, S7080, S8090, S90100 As Integer
    Public GetPlateStats As Boolean 'This has to be set automatically if Plate is selected
    ''' <summary>
    ''' AnnularTitle above zero makes the private Bar title the chart by ring. RowTitle and
    ''' PlateTitle are 0-based when the private BarPlate sets them and 1-based when the public one
    ''' does, which is why only the private Bar adds 1.
    ''' </summary>
    Private RowTitle, PlateTitle, AnnularTitle As Integer

    ''' <summary>
    ''' Drawing through CreateGraphics shows the chart at once, but a repaint erases it. The copy
    ''' that Bar puts in ctrl.Image is the one that persists.
    ''' </summary>
    Public Sub ShowTank(ByVal ctrl As PictureBox)
        If Common.CommonAtt.LoadFlag = True Then
            Bar(ctrl)
            Using cg As Graphics = ctrl.CreateGraphics
                cg.DrawImage(Graph, 0, 0)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Annular is the 1-based ring number. BarAnnular keeps it for the title and converts it to an
    ''' index.
    ''' </summary>
    Public Sub ShowAnnular(ByVal Ctrl As PictureBox, ByVal Annular As Integer)
        BarAnnular(Annular, Ctrl)
    End Sub
    ''' <summary>
    ''' Row and Plate are 0-based indices into Tank.Row and its Plates here, unlike the public
    ''' BarPlate overload, which takes 1-based numbers.
    ''' </summary>
    Public Sub ShowPlate(ByVal Ctrl As PictureBox, ByVal row As Integer, ByVal Plate As Integer)
        BarPlate(row, Plate, Ctrl)
    End Sub

    ''' <summary>
    ''' Refills ComboBox14 with plate numbers 1 to TotalNumberOfPlates and tries to restore the
    ''' previous selection. Example: with a saved index of 4 and only 3 plates, the index is not
    ''' applied, Items(4) throws inside the second Try, and the text stays at 1.
    ''' </summary>
    Public Sub STATSFillPlateNumberCombo()
        Dim index As Integer = 0
        With FormParent
            Try
                ' Read before Clear, because clearing the items resets SelectedIndex to -1.
                index = .ComboBox14.SelectedIndex
            Catch ex As Exception

            End Try
            .ComboBox14.Items.Clear()
            For i = 0 To .TotalNumberOfPlates - 1
                .ComboBox14.Items.Add(i + 1)
            Next
            ' Setting -1 is accepted and clears the selection. An index beyond the new item count
            ' is not applied. Items(0) also expects at least one plate.
            If index < .ComboBox14.Items.Count Then .ComboBox14.SelectedIndex = index
            ' Sets a default text before the saved index is tried below.
            .ComboBox14.Text = .ComboBox14.Items(0)
            Try
                ' A saved index of -1, meaning nothing was selected, makes Items(-1) throw, and
                ' the Catch keeps the default of 1.
                .ComboBox14.Text = .ComboBox14.Items(index)
                .ComboBox14.SelectedText = .ComboBox14.Text
            Catch ex As Exception

            End Try
        End With
    End Sub
    ''' <summary>
    ''' Follows the same pattern as the plate-number combo, here for ComboBox1 with one entry per
    ''' element of Tank.Row. It then rebuilds the plate combo for the chosen row so the two lists
    ''' agree.
    ''' </summary>
    Public Sub STATSFillRowCombo()
        Dim index As Integer = 0
        Dim intCnt As Integer

        With FormParent
            Try
                index = .ComboBox1.SelectedIndex
            Catch ex As Exception

            End Try
            .ComboBox1.Items.Clear()

            ' The displayed numbers are 1-based, so item k stands for Tank.Row(k - 1).
            For intCnt = 0 To Tank.Row.Length - 1
                .ComboBox1.Items.Add(intCnt + 1)
            Next

            .ComboBox1.SelectedIndex = index
            .ComboBox1.Text = .ComboBox1.Items(0)
            Try
                .ComboBox1.Text = .ComboBox1.Items(index)
                .ComboBox1.SelectedText = .ComboBox1.Text
            Catch ex As Exception

            End Try
        End With
        ' The plate picker is rebuilt for the selected row, or for the first row when nothing is
        ' selected.
        STATSFillPlateCombo(Max(FormParent.ComboBox1.SelectedIndex, 0))
    End Sub
    ''' <summary>
    ''' Lists annular ring numbers starting at 1 and does not restore any previous selection.
    ''' </summary>
    Public Sub STATSFillAnnularCombo()
        Dim intCnt As Integer
        With FormParent
            Try
                .ComboBox12.Items.Clear()
            Catch


            End Try
            ' The loop stops at Length - 2, so the list has one entry fewer than Tank.Annular.r
            ' has elements. With five elements it shows 1 to 4.
            For intCnt = 0 To Tank.Annular.r.Length - 2
                .ComboBox12.Items.Add(intCnt + 1)
            Next
            .ComboBox12.Text = .ComboBox12.Items(0)

        End With
    End Sub
    ''' <summary>
    ''' Row is a 0-based index into Tank.Row. The combo gets one 1-based entry per plate of that
    ''' row, and the previous position is shown again as text when that row has enough plates.
    ''' </summary>
    Public Sub STATSFillPlateCombo(ByVal Row As Integer)
        Dim index As Integer = 0
        Dim intCnt As Integer
        With FormParent
            Try
                index = .ComboBox2.SelectedIndex
            Catch ex As Exception

            End Try
            .ComboBox2.Items.Clear()
            For intCnt = 0 To Tank.Row(Row).Plates.Length - 1
                .ComboBox2.Items.Add(intCnt + 1)
            Next
            .ComboBox2.Text = .ComboBox2.Items(0)
            Try
                ' If the chosen row has fewer plates than the old selection index, Items(index)
                ' throws and the text stays at plate 1.
                .ComboBox2.Text = .ComboBox2.Items(index)
                .ComboBox2.SelectedText = .ComboBox2.Text
            Catch ex As Exception

            End Try
        End With
    End Sub

    ''' <summary>
    ''' Builds the floor-wide band counts. The losses of every plate's track defects and transverse
    ''' defects are binned, and the totals replace the eight band fields of Tank.Stats; S010 and
    ''' S1020 are not written. Failures on single defects are swallowed, so a malformed plate lowers
    ''' the counts rather than stopping the scan.
    ''' </summary>
    Public Sub CollectAllPlateStatistics()
        ' Zeroing first makes repeated calls recompute the totals rather than add to earlier ones.
        S2030 = 0
        S3040 = 0
        S4050 = 0
        S5060 = 0
        S6070 = 0
        S7080 = 0
        S8090 = 0
        S90100 = 0
        Dim RowCount, PlateCount As Integer
        For i = 0 To Tank.Row.Length - 1
            For j = 0 To Tank.Row(i).Plates.Length - 1
                RowTitle = RowCount
                PlateTitle = PlateCount
                ' RowCount and PlateCount are the 0-based indices used by every lookup below.
                RowCount = i
                PlateCount = j
                Dim intLp As Integer
                Dim inttrackLen As Integer
                Dim inttransLen As Integer
                Dim intDefLen As Integer
                Dim intCnt As Integer

                Try
                    inttrackLen = Tank.Row(RowCount).Plates(PlateCount).Track.Length
                Catch ex As Exception
                    inttransLen = 0
                End Try

                Try
                    inttransLen = Tank.Row(RowCount).Plates(PlateCount).Transverse.Length
                Catch ex As Exception
                    inttransLen = 0
                End Try
                intCnt = 0
                For intLp = 0 To inttrackLen - 1
                    Try
                        ' When a track has no defect array, the Catch sets intDefLen to 1. The
                        ' inner loop then runs once, its single lookup throws inside its own Try,
                        ' and nothing is counted.
                        intDefLen = Tank.Row(RowCount).Plates(PlateCount).Track(intLp).DefectArr.Length
                    Catch ex As Exception
                        intDefLen = 1
                    End Try
                    For intDefCnt = 0 To intDefLen - 1
                        Try
                            Dim loss As Integer = Tank.Row(RowCount).Plates(PlateCount).Track(intLp).DefectArr(intDefCnt).Loss

                            ' Each band is inclusive at both ends, and only the last one includes
                            ' 100. Loss 45 goes to S4050 and loss 100 goes to S90100. Losses below
                            ' 20 or above 100 match no branch and are not counted.
                            If loss >= 20 And loss <= 29 Then
                                S2030 += 1
                            ElseIf loss >= 30 And loss <= 39 Then
                                S3040 += 1
                            ElseIf loss >= 40 And loss <= 49 Then
                                S4050 += 1
                            ElseIf loss >= 50 And loss <= 59 Then
                                S5060 += 1
                            ElseIf loss >= 60 And loss <= 69 Then
                                S6070 += 1
                            ElseIf loss >= 70 And loss <= 79 Then
                                S7080 += 1
                            ElseIf loss >= 80 And loss <= 89 Then
                                S8090 += 1
                            ElseIf loss >= 90 And loss <= 100 Then
                                S90100 += 1
                            End If
                            intCnt += 1
                        Catch
                        End Try
                    Next

                Next
                Dim intLp2 As Integer = 0
                ' Transverse defects are binned with the same bands into the same counters, so a
                ' plate's totals combine both kinds.
                For intLp2 = 0 To inttransLen - 1
                    Try
                        intDefLen = Tank.Row(RowCount).Plates(PlateCount).Transverse(intLp2).DefectArr.Length
                    Catch ex As Exception

                    End Try
                    For intDefCnt = 0 To intDefLen - 1
                        Try
                            Dim loss As Integer = Tank.Row(RowCount).Plates(PlateCount).Transverse(intLp2).DefectArr(intDefCnt).Loss

                            If loss >= 20 And loss <= 29 Then
                                S2030 += 1
                            ElseIf loss >= 30 And loss <= 39 Then
                                S3040 += 1
                            ElseIf loss >= 40 And loss <= 49 Then
                                S4050 += 1
                            ElseIf loss >= 50 And loss <= 59 Then
                                S5060 += 1
                            ElseIf loss >= 60 And loss <= 69 Then
                                S6070 += 1
                            ElseIf loss >= 70 And loss <= 79 Then
                                S7080 += 1
                            ElseIf loss >= 80 And loss <= 89 Then
                                S8090 += 1
                            ElseIf loss >= 90 And loss <= 100 Then
                                S90100 += 1
                            End If
                            intCnt += 1
                        Catch
                        End Try
                    Next
                Next

            Next
        Next
        ' Only these eight fields are overwritten. FindVal and FindMax read them back when the
        ' floor chart is drawn.
        Tank.Stats.S2030 = S2030
        Tank.Stats.S3040 = S3040
        Tank.Stats.S4050 = S4050
        Tank.Stats.S5060 = S5060
        Tank.Stats.S6070 = S6070
        Tank.Stats.S7080 = S7080
        Tank.Stats.S8090 = S8090
        Tank.Stats.S90100 = S90100
    End Sub
    ''' <summary>
    ''' Renders the chart into a new bitmap the size of the control, then hands clones to Graph and
    ''' to Ctrl.Image. With GetPlateStats True the bars come from this instance's counters.
    ''' Otherwise each bar is the Tank.Stats band count plus the annular region count for that band.
    ''' Any exception is shown in a message box before Graph and the image are replaced, so the
    ''' previous chart stays in place.
    ''' </summary>
    Private Sub Bar(ByVal Ctrl As PictureBox)

        Try
            If Common.CommonAtt.LoadFlag = True Then
                Dim Width, Height, dist, graphwid, GraphHi, LW, TW, TH As Integer
                Dim BarWid As Double
                Dim rect As Rectangle
                Dim Number As Integer = 8

                ' A control with zero width or height makes this constructor throw, and the Catch
                ' then shows the message box.
                Dim b As New Bitmap(Ctrl.Width, Ctrl.Height)
                Height = Ctrl.Height
                Width = Ctrl.Width
                Dim g As Graphics
                g = Graphics.FromImage(b)
                g.Clear(Color.White)
                ' Both margins come from the width. For a 600x400 control: dist = 40, graphwid =
                ' 520, GraphHi = 320, LW = 40, TW = 560, TH = 40 and XAxisY = 360, which is the
                ' pixel row of the x axis.
                dist = CInt(Ctrl.Width / 15)
                graphwid = Ctrl.Width - (2 * dist)
                GraphHi = Ctrl.Height - (2 * dist)
                LW = dist
                TW = graphwid + dist
                TH = dist
                Dim XAxisY As Integer = GraphHi + dist

                rect.X = dist
                rect.Y = dist
                rect.Height = GraphHi
                rect.Width = graphwid
                ' Only the annular area regions are added here; the public Bar also adds defects
                ' along the annular tracks.
                Dim AnnularStatistics() As Integer = GetAreaRegionAnnularStatistics()

                'Find the max value for any stats

                Dim Max As Integer
                ' The scale comes from the largest count among the values actually plotted, so the
                ' tallest bar reaches TH.
                If GetPlateStats = True Then
                    Try
                        Max = FindMaxPlate()
                    Catch ex As Exception
                        ' If finding the maximum fails, the chart uses a fixed scale of 1000 and
                        ' is still drawn.
                        Max = 1000
                    End Try
                Else
                    Try
                        Max = FindMax(AnnularStatistics)
                    Catch ex As Exception
                        Max = 1000
                    End Try
                End If
                ' A maximum of 0 means every band is empty. Using 1000 avoids dividing by zero
                ' below, and every bar is then drawn with zero height.
                If Max = 0 Then
                    Max = 1000
                End If
                ' Pixels per counted defect. With XAxisY 360, TH 40 and Max 20, hei = 16, and a band
                ' of 5 gets a bar 80 px tall from Y = 280.
                Dim hei As Double = (XAxisY - TH) / Max
                ' Each of the eight slots is xwid wide, and a bar fills two thirds of its slot.
                ' For a 600 px wide control, TW - LW = 520, xwid = 65 and BarWid is about 43.3,
                ' drawn as 43, which leaves a 22 px gap.
                BarWid = (TW - LW) / (Number * 1.5)
                Dim xwid As Integer = CInt((TW - LW) / Number)
                Dim val1 As Integer
                Dim Font As New Font("Arial", 10, FontStyle.Regular)
                Dim SF As New StringFormat()
                SF.Alignment = StringAlignment.Center
                Dim trect As New Rectangle
                ' ReDim with Number gives indices 0 to 8; the loop fills only 0 to 7.
                ReDim StatisticsDimensions(Number)
                For i = 0 To 7
                    trect.X = LW + (xwid * i)
                    If GetPlateStats = True Then
                        ' Bar i shows band i + 2, because FindVal, FindValPlate and GetColour
                        ' number the 0-10% band as 0. So i = 0 is the 20-29% band.
                        val1 = FindValPlate(i + 2)
                    Else
                        val1 = FindVal(i + 2)
                        Try

                            ' AnnularStatistics already uses index 0 for the 20% band, so slot i
                            ' lines up with FindVal(i + 2).
                            val1 = val1 + AnnularStatistics(i)
                        Catch ex As Exception

                        End Try
                    End If

                    ' Storing the Double result in the Integer rectangle field rounds the bar top
                    ' to a whole pixel.
                    trect.Y = XAxisY - (hei * val1)
                    trect.Height = XAxisY - trect.Y
                    trect.Width = CInt(BarWid)
                    ' Each entry gets X and Width equal to the slot width, Height equal to Max and
                    ' Y equal to 0. In the 600 px example with Max 20, that is 65, 65, 20 and 0.
                    StatisticsDimensions(i).X = CInt((TW - LW) / Number)
                    StatisticsDimensions(i).Width = CInt((TW - LW) / Number)
                    StatisticsDimensions(i).Height = Max
                    StatisticsDimensions(i).Y = 0

                    Dim brush As New SolidBrush(GetColour(i + 2))
                    g.FillRectangle(brush, trect)
                    g.DrawRectangle(Pens.Black, trect)
                    ' For i = 0 the label reads 20% - 29%, and each later bar moves up by 10. For
                    ' i = 7 it reads 90% - 100%, because that band includes 100.
                    If i = 7 Then
                        g.DrawString(((i + 1) * 10) + 10 & "% - " & ((i + 2) * 10) + 10 & "%", Font, Brushes.Black, CSng(trect.X + (BarWid / 2)), CSng(XAxisY + 10), SF)
                    Else
                        g.DrawString(((i + 1) * 10) + 10 & "% - " & ((i + 2) * 10) + 10 - 1 & "%", Font, Brushes.Black, CSng(trect.X + (BarWid / 2)), CSng(XAxisY + 10), SF)
                    End If
                    ' The count is printed one font height above the bar top, centred on the bar.
                    g.DrawString(val1, Font, Brushes.Black, CSng(trect.X + (BarWid / 2)), CSng(trect.Y - Font.Height), SF)
                    brush.Dispose()
                Next
                Dim Pen = New Pen(Color.Black, 2)
                Pen.StartCap = LineCap.ArrowAnchor
                ' The y axis starts half a margin above TH, so its arrowhead at the start point
                ' sits above the tallest bar. For a 600 px width it runs from Y = 20 down to 360.
                g.DrawLine(Pen, LW, TH - (dist \ 2), LW, XAxisY)

                Pen.StartCap = LineCap.NoAnchor
                Pen.EndCap = LineCap.ArrowAnchor
                ' The x axis runs along XAxisY from LW to TW, with the arrowhead at the right end.
                g.DrawLine(Pen, LW, XAxisY, TW, XAxisY)

                Dim FontName = New Font("Arial", 12, FontStyle.Bold)
                Dim sf2 = New StringFormat()
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                sf2.Alignment = StringAlignment.Center
                ' The title spans the full bitmap width inside the top margin, TH high and 5 px
                ' below the top edge.
                Dim TitleRect As New RectangleF
                TitleRect.Width = b.Width
                TitleRect.Height = TH
                TitleRect.X = 0
                TitleRect.Y = 5
                Dim sTitle As String
                ' AnnularTitle is tested first, so a ring chart gets a ring title even though it
                ' also sets GetPlateStats. The private BarPlate clears AnnularTitle to get the
                ' plate title.
                If GetPlateStats = True AndAlso AnnularTitle > 0 Then
                    sTitle = "Number of discontinuities on annular ring " & AnnularTitle & ", in bands of 10%"
                ElseIf GetPlateStats = True Then
                    If Tank.RowPlateNumbering Then
                        ' RowTitle and PlateTitle are 0-based here, so 1 is added for display.
                        sTitle = "Number of discontinuities on plate at row " & RowTitle + 1 & " and plate number " & PlateTitle + 1 & ", in bands of 10%"
                    Else
                        ' The 1-based row and plate are passed to
                        ' RowPlateNumberingClass.RowPlateToNumber, and its result is shown as the
                        ' plate label.
                        sTitle = "Number of discontinuities on plate " & RowPlateNumberingClass.RowPlateToNumber(RowTitle + 1, PlateTitle + 1) & ", in bands of 10%"
                    End If

                Else
                    sTitle = "Number of discontinuities on tank floor " & Tank.TankID & " in bands of 10%"
                End If
                g.DrawString(sTitle, FontName, Brushes.Red, TitleRect, sf2)

                sf2.LineAlignment = StringAlignment.Center
                sf2.Alignment = StringAlignment.Center
                Dim brushx = New SolidBrush(Color.Blue)
                Dim RectX As New RectangleF()
                ' The x-axis caption fills the area from 10 px below the axis to the bottom edge
                ' and is centred both ways.
                RectX.Y = XAxisY + 10
                RectX.X = 0
                RectX.Width = Ctrl.Width
                RectX.Height = Ctrl.Height - XAxisY
                g.DrawString("X Axis:  Grouped Percentages (10% per bar)", FontName, (brushx), RectX, sf2)
                Dim rectGraphic As RectangleF
                ' The container holds the translate and rotate below, and EndContainer restores
                ' the untransformed state for anything drawn after it.
                Dim state = g.BeginContainer()
                sf2.FormatFlags = StringFormatFlags.DirectionVertical
                rectGraphic.Y = 0
                rectGraphic.X = 1
                rectGraphic.Width = LW - 1
                rectGraphic.Height = Ctrl.Height
                ' Vertical text runs top to bottom. Moving the origin to (LW - 1, Height) and
                ' turning 180 degrees makes it read bottom to top while keeping it inside the left
                ' margin.
                g.TranslateTransform(rectGraphic.Width, rectGraphic.Height)
                g.RotateTransform(180)
                g.DrawString("Y Axis:  Number of discontinuities", FontName, (brushx), rectGraphic, sf2)
                g.EndContainer(state)
                g.Dispose()
                Font.Dispose()
                FontName.Dispose()
                Pen.Dispose()
                brushx.Dispose()
                SF.Dispose()
                sf2.Dispose()

                ' The old bitmaps are disposed only after the new ones are assigned, so the
                ' PictureBox never holds a disposed image. b is disposed because only its clones
                ' are kept.
                Dim oldGraph As Bitmap = Graph
                Dim oldImage As Image = Ctrl.Image
                Graph = b.Clone
                Ctrl.Image = b.Clone
                If oldGraph IsNot Nothing Then oldGraph.Dispose()
                If oldImage IsNot Nothing Then oldImage.Dispose()
                b.Dispose()
                GC.Collect()
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Draws the same chart straight onto a Graphics the caller supplies and uses the control only
    ''' for its size. It does not dispose g and leaves Graph, the control's Image and
    ''' StatisticsDimensions untouched. For the floor chart it adds both annular track and region
    ''' counts, and its title names either a plate or the floor.
    ''' </summary>
    Public Sub Bar(ByVal ctrl As Control, ByVal g As Graphics)
        Try
            If Common.CommonAtt.LoadFlag = True Then
                Dim Width, Height, dist, graphwid, GraphHi, LW, TW, TH As Integer
                Dim BarWid As Double
                Dim rect As Rectangle
                Dim Number As Integer = 8

                Height = ctrl.Height
                Width = ctrl.Width
                g.Clear(Color.White)
                dist = CInt(ctrl.Width / 15)
                graphwid = ctrl.Width - (2 * dist)
                GraphHi = ctrl.Height - (2 * dist)
                LW = dist
                TW = graphwid + dist
                TH = dist
                Dim XAxisY As Integer = GraphHi + dist
                rect.X = dist
                rect.Y = dist
                rect.Height = GraphHi
                rect.Width = graphwid
                ' This overload adds both the track defects and the area regions of every annular
                ' ring.
                Dim AnnularStatistics() As Integer = GetAllAnnularStatistics()

                'Find the max value for any stats

                Dim Max As Integer
                If GetPlateStats = True Then
                    Max = FindMaxPlate()
                Else
                    Max = FindMax(AnnularStatistics)
                End If
                ' When Max is 0, Double division gives infinity instead of throwing, and the
                ' Integer conversion below fails and is caught.
                Dim hei As Double = (XAxisY - TH) / Max
                BarWid = (TW - LW) / (Number * 1.5)
                Dim xwid As Integer = CInt((TW - LW) / Number)
                Dim val1 As Integer
                Dim Font As New Font("Arial", 10, FontStyle.Regular)
                Dim SF As New StringFormat()
                SF.Alignment = StringAlignment.Center
                Dim trect As New Rectangle
                For i = 0 To 7
                    trect.X = LW + (xwid * i)
                    If GetPlateStats = True Then
                        val1 = FindValPlate(i + 2)
                    Else
                        val1 = FindVal(i + 2)
                        Try
                            val1 = val1 + AnnularStatistics(i)
                        Catch
                        End Try
                    End If
                    Try
                        ' With an infinite or NaN height the Integer conversion throws. The Catch
                        ' puts the bar top on the axis, so that bar has zero height.
                        trect.Y = XAxisY - (hei * val1)
                    Catch
                        trect.Y = XAxisY
                    End Try
                    trect.Height = XAxisY - trect.Y
                    trect.Width = CInt(BarWid)
                    Dim brush As New SolidBrush(GetColour(i + 2))
                    g.FillRectangle(brush, trect)
                    g.DrawRectangle(Pens.Black, trect)
                    If i = 7 Then
                        g.DrawString(((i + 1) * 10) + 10 & "% - " & ((i + 2) * 10) + 10 & "%", Font, Brushes.Black, CSng(trect.X + (BarWid / 2)), CSng(XAxisY + 10), SF)
                    Else
                        g.DrawString(((i + 1) * 10) + 10 & "% - " & ((i + 2) * 10) + 10 - 1 & "%", Font, Brushes.Black, CSng(trect.X + (BarWid / 2)), CSng(XAxisY + 10), SF)
                    End If

                    g.DrawString(val1, Font, Brushes.Black, CSng(trect.X + (BarWid / 2)), CSng(trect.Y - Font.Height), SF)
                    brush.Dispose()
                Next
                Dim Pen = New Pen(Color.Black, 2)
                Pen.StartCap = LineCap.ArrowAnchor
                g.DrawLine(Pen, LW, TH - (dist \ 2), LW, XAxisY)

                Pen.StartCap = LineCap.NoAnchor
                Pen.EndCap = LineCap.ArrowAnchor
                g.DrawLine(Pen, LW, XAxisY, TW, XAxisY)

                Dim FontName = New Font("Arial", 12, FontStyle.Bold)
                Dim sf2 = New StringFormat()
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                sf2.Alignment = StringAlignment.Center
                Dim TitleRect As New RectangleF
                TitleRect.Width = ctrl.Width
                TitleRect.Height = TH
                TitleRect.X = 0
                TitleRect.Y = 5
                Dim sTitle As String
                If GetPlateStats = True Then
                    If Tank.RowPlateNumbering Then
                        ' RowTitle and PlateTitle already hold the 1-based numbers passed to the
                        ' public BarPlate, so no 1 is added.
                        sTitle = "Number of discontinuities on plate at row " & RowTitle & " and plate number " & PlateTitle & ", in bands of 10%"
                    Else
                        sTitle = "Number of discontinuities on plate " & RowPlateNumberingClass.RowPlateToNumber(RowTitle, PlateTitle) & ", in bands of 10%"
                    End If

                Else
                    sTitle = "Number of discontinuities on tank floor " & Tank.TankID & " in bands of 10%"
                End If
                g.DrawString(sTitle, FontName, Brushes.Red, TitleRect, sf2)

                sf2.LineAlignment = StringAlignment.Center
                sf2.Alignment = StringAlignment.Center
                Dim brushx = New SolidBrush(Color.Blue)
                Dim RectX As New RectangleF()
                RectX.Y = XAxisY + 10
                RectX.X = 0
                RectX.Width = ctrl.Width
                RectX.Height = ctrl.Height - XAxisY
                g.DrawString("X Axis:  Grouped Percentages (10% per bar)", FontName, (brushx), RectX, sf2)
                Dim rectGraphic As RectangleF
                Dim state = g.BeginContainer()
                sf2.FormatFlags = StringFormatFlags.DirectionVertical
                rectGraphic.Y = 0
                rectGraphic.X = 1
                rectGraphic.Width = LW - 1
                rectGraphic.Height = ctrl.Height
                g.TranslateTransform(rectGraphic.Width, rectGraphic.Height)
                g.RotateTransform(180)
                g.DrawString("Y Axis:  Number of discontinuities", FontName, (brushx), rectGraphic, sf2)
                g.EndContainer(state)

            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Counts one plate's track and transverse defects into the band fields, then renders through
    ''' the private Bar with GetPlateStats raised only for that call. Row and Plate are 0-based
    ''' indices. AnnularTitle is cleared so that the title names the plate.
    ''' </summary>
    Private Sub BarPlate(ByVal Row As Integer, ByVal Plate As Integer, ByVal ctrl As Control)

        AnnularTitle = 0
        RowTitle = Row
        PlateTitle = Plate

        S2030 = 0
        S3040 = 0
        S4050 = 0
        S5060 = 0
        S6070 = 0
        S7080 = 0
        S8090 = 0
        S90100 = 0


        Dim intLp As Integer
        Dim intDefLen As Integer
        Dim intCnt As Integer = 0
        ' A track without a defect array is skipped and the other tracks are still counted.
        ' The transverse pass below still runs in its own Try.
        Try
            For intLp = 0 To (Tank.Row(Row).Plates(Plate).Track.Length) - 1
                Try
                For intDefCnt = 0 To (Tank.Row(Row).Plates(Plate).Track(intLp).DefectArr.Length) - 1
                    Dim loss As Integer = Tank.Row(Row).Plates(Plate).Track(intLp).DefectArr(intDefCnt).Loss
                    If loss >= 20 And loss <= 29 Then
                        S2030 += 1
                    ElseIf loss >= 30 And loss <= 39 Then
                        S3040 += 1
                    ElseIf loss >= 40 And loss <= 49 Then
                        S4050 += 1
                    ElseIf loss >= 50 And loss <= 59 Then
                        S5060 += 1
                    ElseIf loss >= 60 And loss <= 69 Then
                        S6070 += 1
                    ElseIf loss >= 70 And loss <= 79 Then
                        S7080 += 1
                    ElseIf loss >= 80 And loss <= 89 Then
                        S8090 += 1
                    ElseIf loss >= 90 And loss <= 100 Then
                        S90100 += 1
                    End If
                    intCnt += 1
                Next
                Catch
                End Try
            Next
        Catch

        End Try

        ' A missing Transverse array or a defect that fails to read ends the transverse pass at
        ' that point, and the counts gathered so far are kept.
        Try

            Dim intTransLen = Tank.Row(Row).Plates(Plate).Transverse.Length
            Dim intLp2 As Integer = 0
            For intLp2 = 0 To intTransLen - 1
                For intDefCnt = 0 To (Tank.Row(Row).Plates(Plate).Transverse(intLp2).DefectArr.Length) - 1
                    Dim loss As Integer = Tank.Row(Row).Plates(Plate).Transverse(intLp2).DefectArr(intDefCnt).Loss
                    If loss >= 20 And loss <= 29 Then
                        S2030 += 1
                    ElseIf loss >= 30 And loss <= 39 Then
                        S3040 += 1
                    ElseIf loss >= 40 And loss <= 49 Then
                        S4050 += 1
                    ElseIf loss >= 50 And loss <= 59 Then
                        S5060 += 1
                    ElseIf loss >= 60 And loss <= 69 Then
                        S6070 += 1
                    ElseIf loss >= 70 And loss <= 79 Then
                        S7080 += 1
                    ElseIf loss >= 80 And loss <= 89 Then
                        S8090 += 1
                    ElseIf loss >= 90 And loss <= 100 Then
                        S90100 += 1
                    End If
                    intCnt += 1
                Next
            Next
        Catch

        End Try
        ' The flag is raised only for this render, so later floor charts read Tank.Stats again.
        ' Bar catches its own exceptions, so the reset below is reached.
        GetPlateStats = True
        ' ctrl must be a PictureBox for this cast to succeed.
        Bar(CType(ctrl, PictureBox))
        GetPlateStats = False
    End Sub

    ''' <summary>
    ''' Takes 1-based row and plate numbers. They are stored unchanged for the title and decremented
    ''' for indexing, so Row 2, Plate 5 reads Tank.Row(1).Plates(4) and the title names row 2, plate
    ''' 5. The counts go into the same fields the private overload uses, and the chart is then drawn
    ''' on the supplied Graphics.
    ''' </summary>
    Public Sub BarPlate(ByVal Row As Integer, ByVal Plate As Integer, ByVal ctrl As Control, ByVal g As Graphics)
        RowTitle = Row
        PlateTitle = Plate
        Row -= 1
        Plate -= 1

        S2030 = 0
        S3040 = 0
        S4050 = 0
        S5060 = 0
        S6070 = 0
        S7080 = 0
        S8090 = 0
        S90100 = 0


        Dim intLp As Integer
        Dim intTrackLen As Integer
        Dim intDefLen As Integer
        Dim intCnt As Integer = 0
        Try
            intTrackLen = (Tank.Row(Row).Plates(Plate).Track.Length)
        Catch
            intCnt = 0
        End Try

        ' intCnt is reused here to hold the number of transverse entries, and it falls back to 0
        ' when they cannot be read.
        Try
            intCnt = Tank.Row(Row).Plates(Plate).Transverse.Length
        Catch
            intCnt = 0

        End Try
        Dim intCnt2 As Integer = 0
        For intLp = 0 To intTrackLen - 1
            Try
                intDefLen = (Tank.Row(Row).Plates(Plate).Track(intLp).DefectArr.Length)
            Catch

            End Try

            ' Each defect lookup has its own Try, so a bad entry skips only itself.
            For intDefCnt = 0 To intDefLen - 1
                Try
                    Dim loss As Integer = Tank.Row(Row).Plates(Plate).Track(intLp).DefectArr(intDefCnt).Loss
                    If loss >= 20 And loss <= 29 Then
                        S2030 += 1
                    ElseIf loss >= 30 And loss <= 39 Then
                        S3040 += 1
                    ElseIf loss >= 40 And loss <= 49 Then
                        S4050 += 1
                    ElseIf loss >= 50 And loss <= 59 Then
                        S5060 += 1
                    ElseIf loss >= 60 And loss <= 69 Then
                        S6070 += 1
                    ElseIf loss >= 70 And loss <= 79 Then
                        S7080 += 1
                    ElseIf loss >= 80 And loss <= 89 Then
                        S8090 += 1
                    ElseIf loss >= 90 And loss <= 100 Then
                        S90100 += 1
                    End If
                    intCnt2 += 1
                Catch

                End Try
            Next
        Next
        Dim intLp2 As Integer = 0
        For intLp2 = 0 To intCnt - 1
            Try
                intDefLen = (Tank.Row(Row).Plates(Plate).Transverse(intLp2).DefectArr.Length)
            Catch ex As Exception

            End Try

            For intDefCnt = 0 To intDefLen - 1
                Try
                    Dim loss As Integer = Tank.Row(Row).Plates(Plate).Transverse(intLp2).DefectArr(intDefCnt).Loss
                    If loss >= 20 And loss <= 29 Then
                        S2030 += 1
                    ElseIf loss >= 30 And loss <= 39 Then
                        S3040 += 1
                    ElseIf loss >= 40 And loss <= 49 Then
                        S4050 += 1
                    ElseIf loss >= 50 And loss <= 59 Then
                        S5060 += 1
                    ElseIf loss >= 60 And loss <= 69 Then
                        S6070 += 1
                    ElseIf loss >= 70 And loss <= 79 Then
                        S7080 += 1
                    ElseIf loss >= 80 And loss <= 89 Then
                        S8090 += 1
                    ElseIf loss >= 90 And loss <= 100 Then
                        S90100 += 1
                    End If
                    intCnt2 += 1
                Catch
                End Try
            Next
        Next

        ' GetPlateStats is raised only around this call. The public Bar catches its own errors, so
        ' the flag is reset afterwards.
        Try
            GetPlateStats = True
            Bar(ctrl, g)

            GetPlateStats = False
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Counts annular defects for the bands 20-29% up to 90-100%, first along every track in
    ''' Annular_tracks and then over the area regions in Tank.Annular.r. A failure inside one ring
    ''' or region skips only the rest of that ring or region. The array is created before the Try,
    ''' so it is always returned.
    ''' </summary>
    Private Function GetAllAnnularStatistics() As Array
        ' An upper bound of 8 gives nine elements; slot 8 is never incremented and stays 0.
        Dim AnnularStatistics(8) As Integer

        Try

            Dim intLp, intLp2, intLp3, intDefLen, intArrLen, intDefCnt As Integer
            intDefLen = 0
            intArrLen = 0
            intDefCnt = 0
            For intLp3 = 0 To (Annular_tracks.Annular.Length - 1)
                Try
                    For intLp2 = 0 To (Annular_tracks.Annular(intLp3).Annular_track.Length - 1)
                        intArrLen = Annular_tracks.Annular(intLp3).Annular_track(intLp2).DefectArr.Length
                        For intLp = 0 To intArrLen - 1
                            Dim loss As Integer = Annular_tracks.Annular(intLp3).Annular_track(intLp2).DefectArr(intLp).Loss
                            ' Index 0 is the 20% band here, two below the band numbers FindVal
                            ' uses.
                            If loss >= 20 And loss <= 29 Then
                                AnnularStatistics(0) += 1
                            ElseIf loss >= 30 And loss <= 39 Then
                                AnnularStatistics(1) += 1
                            ElseIf loss >= 40 And loss <= 49 Then
                                AnnularStatistics(2) += 1
                            ElseIf loss >= 50 And loss <= 59 Then
                                AnnularStatistics(3) += 1
                            ElseIf loss >= 60 And loss <= 69 Then
                                AnnularStatistics(4) += 1
                            ElseIf loss >= 70 And loss <= 79 Then
                                AnnularStatistics(5) += 1
                            ElseIf loss >= 80 And loss <= 89 Then
                                AnnularStatistics(6) += 1
                            ElseIf loss >= 90 And loss <= 100 Then
                                AnnularStatistics(7) += 1
                            End If
                            intDefCnt += 1
                        Next
                    Next
                Catch
                End Try
            Next
            Dim intLp4 As Integer

            For intLp4 = 0 To Tank.Annular.r.Length - 1
                Try
                    intArrLen = Tank.Annular.r(intLp4).Poly.Length

                    If intArrLen > 0 Then
                        For intLp2 = 0 To intArrLen - 1
                            Dim loss As Integer = Tank.Annular.r(intLp4).Poly(intLp2).Loss
                            If loss >= 20 And loss <= 29 Then
                                AnnularStatistics(0) += 1
                            ElseIf loss >= 30 And loss <= 39 Then
                                AnnularStatistics(1) += 1
                            ElseIf loss >= 40 And loss <= 49 Then
                                AnnularStatistics(2) += 1
                            ElseIf loss >= 50 And loss <= 59 Then
                                AnnularStatistics(3) += 1
                            ElseIf loss >= 60 And loss <= 69 Then
                                AnnularStatistics(4) += 1
                            ElseIf loss >= 70 And loss <= 79 Then
                                AnnularStatistics(5) += 1
                            ElseIf loss >= 80 And loss <= 89 Then
                                AnnularStatistics(6) += 1
                            ElseIf loss >= 90 And loss <= 100 Then
                                AnnularStatistics(7) += 1
                            End If
                            intDefCnt += 1
                        Next
                    End If
                Catch
                End Try

            Next

        Catch ex As Exception

        End Try

        Return AnnularStatistics
    End Function
    ''' <summary>
    ''' Uses the same array shape and bands as GetAllAnnularStatistics but counts only the area
    ''' regions in Tank.Annular.r, not the track defects. The private Bar uses it for the floor
    ''' chart.
    ''' </summary>
    Private Function GetAreaRegionAnnularStatistics() As Array
        Dim AnnularStatistics(8) As Integer
        Try
            Dim intLp2, intDefLen, intArrLen, intDefCnt As Integer
            intDefLen = 0
            intArrLen = 0
            intDefCnt = 0
            Dim intLenAnnular As Integer
            intLenAnnular = Annular_tracks.Annular.Length


            For intLp4 = 0 To Tank.Annular.r.Length - 1
                Try
                    intArrLen = Tank.Annular.r(intLp4).Poly.Length

                    If intArrLen > 0 Then
                        For intLp2 = 0 To intArrLen - 1
                            Dim loss As Integer = Tank.Annular.r(intLp4).Poly(intLp2).Loss
                            If loss >= 20 And loss <= 29 Then
                                AnnularStatistics(0) += 1
                            ElseIf loss >= 30 And loss <= 39 Then
                                AnnularStatistics(1) += 1
                            ElseIf loss >= 40 And loss <= 49 Then
                                AnnularStatistics(2) += 1
                            ElseIf loss >= 50 And loss <= 59 Then
                                AnnularStatistics(3) += 1
                            ElseIf loss >= 60 And loss <= 69 Then
                                AnnularStatistics(4) += 1
                            ElseIf loss >= 70 And loss <= 79 Then
                                AnnularStatistics(5) += 1
                            ElseIf loss >= 80 And loss <= 89 Then
                                AnnularStatistics(6) += 1
                            ElseIf loss >= 90 And loss <= 100 Then
                                AnnularStatistics(7) += 1
                            End If
                            intDefCnt += 1
                        Next
                    End If
                Catch
                End Try
            Next

        Catch ex As Exception

        End Try

        Return AnnularStatistics
    End Function
    ''' <summary>
    ''' Counts one annular ring's track defects and area-region entries into the band fields, then
    ''' renders through the private Bar. Annular arrives 1-based and stays 1-based in AnnularTitle,
    ''' which gives the ring title. The decremented value indexes both Annular_tracks.Annular and
    ''' Tank.Annular.r.
    ''' </summary>
    Private Sub BarAnnular(ByVal Annular As Integer, ByVal ctrl As Control)
        AnnularTitle = Annular
        Annular -= 1
        S2030 = 0
        S3040 = 0
        S4050 = 0
        S5060 = 0
        S6070 = 0
        S7080 = 0
        S8090 = 0
        S90100 = 0

        'You can safely make the assumption that the only statistics available here is the Floor statistics


        Dim intArrLen As Integer
        Dim intDefLen As Integer
        Dim intCnt As Integer = 0


        Try
            ' A ring with no tracks, or an index out of range, throws here and skips the whole
            ' track pass, but the region pass below still runs.
            For intLp = 0 To Annular_tracks.Annular(Annular).Annular_track.Length - 1
                Try
                intDefLen = (Annular_tracks.Annular(Annular).Annular_track(intLp).DefectArr.Length)
                For intDefCnt = 0 To (intDefLen - 1)
                    Dim loss As Integer = Annular_tracks.Annular(Annular).Annular_track(intLp).DefectArr(intDefCnt).Loss
                    If loss >= 20 And loss <= 29 Then
                        S2030 += 1
                    ElseIf loss >= 30 And loss <= 39 Then
                        S3040 += 1
                    ElseIf loss >= 40 And loss <= 49 Then
                        S4050 += 1
                    ElseIf loss >= 50 And loss <= 59 Then
                        S5060 += 1
                    ElseIf loss >= 60 And loss <= 69 Then
                        S6070 += 1
                    ElseIf loss >= 70 And loss <= 79 Then
                        S7080 += 1
                    ElseIf loss >= 80 And loss <= 89 Then
                        S8090 += 1
                    ElseIf loss >= 90 And loss <= 100 Then
                        S90100 += 1
                    End If
                    intCnt += 1
                Next
                Catch
                End Try
            Next
        Catch
        End Try

        Try
            ' Region entries for the same ring index are added on top of the track counts.
            intArrLen = Tank.Annular.r(Annular).Poly.Length
            If intArrLen > 0 Then
                For intLp = 0 To intArrLen - 1
                    Dim loss As Integer = Tank.Annular.r(Annular).Poly(intLp).Loss
                    If loss >= 20 And loss <= 29 Then
                        S2030 += 1
                    ElseIf loss >= 30 And loss <= 39 Then
                        S3040 += 1
                    ElseIf loss >= 40 And loss <= 49 Then
                        S4050 += 1
                    ElseIf loss >= 50 And loss <= 59 Then
                        S5060 += 1
                    ElseIf loss >= 60 And loss <= 69 Then
                        S6070 += 1
                    ElseIf loss >= 70 And loss <= 79 Then
                        S7080 += 1
                    ElseIf loss >= 80 And loss <= 89 Then
                        S8090 += 1
                    ElseIf loss >= 90 And loss <= 100 Then
                        S90100 += 1
                    End If
                    intCnt += 1
                Next
            End If
        Catch

        End Try
        ' As in BarPlate, ctrl must be a PictureBox, and the flag is lowered again after
        ' rendering.
        GetPlateStats = True
        Bar(CType(ctrl, PictureBox))
        GetPlateStats = False
    End Sub
    ''' <summary>
    ''' Counts the same track and region defects for one 1-based ring as the private overload, then
    ''' draws on the supplied Graphics.
    ''' </summary>
    Public Sub BarAnnular(ByVal Annular As Integer, ByVal ctrl As Control, ByVal g As Graphics)
        AnnularTitle = Annular
        Annular -= 1
        S2030 = 0
        S3040 = 0
        S4050 = 0
        S5060 = 0
        S6070 = 0
        S7080 = 0
        S8090 = 0
        S90100 = 0

        Dim intLp As Integer
        Dim intArrLen As Integer
        Dim intDefLen As Integer
        Dim intCnt As Integer = 0
        ' If the ring cannot be read, intArrLen stays 0 and the track loop does not run.
        Try
            intArrLen = Annular_tracks.Annular(Annular).Annular_track.Length
        Catch

        End Try
        intCnt = 0
        Dim intLp2 As Integer
        For intLp = 0 To intArrLen - 1
            Try
                intDefLen = Annular_tracks.Annular(Annular).Annular_track(intLp).DefectArr.Length
            Catch

            End Try

            For intLp2 = 0 To intDefLen - 1
                Try
                    Dim loss As Integer = Annular_tracks.Annular(Annular).Annular_track(intLp).DefectArr(intLp2).Loss
                    If loss >= 20 And loss <= 29 Then
                        S2030 += 1
                    ElseIf loss >= 30 And loss <= 39 Then
                        S3040 += 1
                    ElseIf loss >= 40 And loss <= 49 Then
                        S4050 += 1
                    ElseIf loss >= 50 And loss <= 59 Then
                        S5060 += 1
                    ElseIf loss >= 60 And loss <= 69 Then
                        S6070 += 1
                    ElseIf loss >= 70 And loss <= 79 Then
                        S7080 += 1
                    ElseIf loss >= 80 And loss <= 89 Then
                        S8090 += 1
                    ElseIf loss >= 90 And loss <= 100 Then
                        S90100 += 1
                    End If
                    intCnt += 1
                Catch
                End Try
            Next
        Next
        Try
            ' intDefLen is reused here for the number of region entries.
            intDefLen = Tank.Annular.r(Annular).Poly.Length
            If intDefLen > 0 Then
                For intLp3 = 0 To intDefLen - 1
                    Dim loss As Integer = Tank.Annular.r(Annular).Poly(intLp3).Loss
                    If loss >= 20 And loss <= 29 Then
                        S2030 += 1
                    ElseIf loss >= 30 And loss <= 39 Then
                        S3040 += 1
                    ElseIf loss >= 40 And loss <= 49 Then
                        S4050 += 1
                    ElseIf loss >= 50 And loss <= 59 Then
                        S5060 += 1
                    ElseIf loss >= 60 And loss <= 69 Then
                        S6070 += 1
                    ElseIf loss >= 70 And loss <= 79 Then
                        S7080 += 1
                    ElseIf loss >= 80 And loss <= 89 Then
                        S8090 += 1
                    ElseIf loss >= 90 And loss <= 100 Then
                        S90100 += 1
                    End If
                    intCnt += 1
                Next
            End If
        Catch
        End Try
        Try
            GetPlateStats = True
            Bar(ctrl, g)
            GetPlateStats = False
        Catch EX As Exception
            MsgBox(EX.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Maps a band number, from 0 for 0-10% up to 9 for 90-100%, to its ColourClass colour. Bands 0
    ''' and 1 share Less20. Any other number returns Color.Empty.
    ''' </summary>
    Private Function GetColour(ByVal val As Integer) As Color
        Dim Colour As New ColourClass
        Dim ColourVal As Color
        Select Case val
            Case 0
                ColourVal = ColourClass.Colour.Less20
            Case 1
                ColourVal = ColourClass.Colour.Less20
            Case 2
                ColourVal = ColourClass.Colour.Less30
            Case 3
                ColourVal = ColourClass.Colour.Less40
            Case 4
                ColourVal = ColourClass.Colour.Less50
            Case 5
                ColourVal = ColourClass.Colour.Less60
            Case 6
                ColourVal = ColourClass.Colour.Less70
            Case 7
                ColourVal = ColourClass.Colour.Less80
            Case 8
                ColourVal = ColourClass.Colour.Less90
            Case 9
                ColourVal = ColourClass.Colour.Less100
        End Select
        Return ColourVal
    End Function
    Private Function FindMax(ByVal AnnularStatistics() As Integer) As Integer
        Dim max As Integer = 0
        Try
            ' S010 and S1020 are compared too, although the chart plots only the eight bands from
            ' 20%, so either one can set the scale.
            If Tank.Stats.S010 > max Then max = Tank.Stats.S010
            If Tank.Stats.S1020 > max Then max = Tank.Stats.S1020
            ' Each plotted band is compared as its Tank.Stats count plus the matching annular
            ' slot, the same value the floor chart draws. An array that is too short throws, and
            ' the Catch returns the maximum found so far.
            If Tank.Stats.S2030 + AnnularStatistics(0) > max Then max = Tank.Stats.S2030 + AnnularStatistics(0)
            If Tank.Stats.S3040 + AnnularStatistics(1) > max Then max = Tank.Stats.S3040 + AnnularStatistics(1)
            If Tank.Stats.S4050 + AnnularStatistics(2) > max Then max = Tank.Stats.S4050 + AnnularStatistics(2)
            If Tank.Stats.S5060 + AnnularStatistics(3) > max Then max = Tank.Stats.S5060 + AnnularStatistics(3)
            If Tank.Stats.S6070 + AnnularStatistics(4) > max Then max = Tank.Stats.S6070 + AnnularStatistics(4)
            If Tank.Stats.S7080 + AnnularStatistics(5) > max Then max = Tank.Stats.S7080 + AnnularStatistics(5)
            If Tank.Stats.S8090 + AnnularStatistics(6) > max Then max = Tank.Stats.S8090 + AnnularStatistics(6)
            If Tank.Stats.S90100 + AnnularStatistics(7) > max Then max = Tank.Stats.S90100 + AnnularStatistics(7)
        Catch ex As Exception

        End Try

        Return max
    End Function
    ''' <summary>
    ''' Returns the floor count for band Val, where 0 is 0-10%. A negative stored count is clamped
    ''' to 0 and written back into Tank.Stats. A Val outside 0 to 9 matches no Case and returns 0.
    ''' </summary>
    Private Function FindVal(ByVal Val As Integer) As Integer
        Select Case Val
            Case 0
                Tank.Stats.S010 = CheckNegativeStatistic(Tank.Stats.S010, 0)
                Return Tank.Stats.S010
            Case 1
                Tank.Stats.S1020 = CheckNegativeStatistic(Tank.Stats.S1020, 0)
                Return Tank.Stats.S1020
            Case 2
                Tank.Stats.S2030 = CheckNegativeStatistic(Tank.Stats.S2030, 0)
                Return Tank.Stats.S2030
            Case 3
                Tank.Stats.S3040 = CheckNegativeStatistic(Tank.Stats.S3040, 0)
                Return Tank.Stats.S3040
            Case 4
                Tank.Stats.S4050 = CheckNegativeStatistic(Tank.Stats.S4050, 0)
                Return Tank.Stats.S4050
            Case 5
                Tank.Stats.S5060 = CheckNegativeStatistic(Tank.Stats.S5060, 0)
                Return Tank.Stats.S5060
            Case 6
                Tank.Stats.S6070 = CheckNegativeStatistic(Tank.Stats.S6070, 0)
                Return Tank.Stats.S6070
            Case 7
                Tank.Stats.S7080 = CheckNegativeStatistic(Tank.Stats.S7080, 0)
                Return Tank.Stats.S7080
            Case 8
                Tank.Stats.S8090 = CheckNegativeStatistic(Tank.Stats.S8090, 0)
                Return Tank.Stats.S8090
            Case 9
                Tank.Stats.S90100 = CheckNegativeStatistic(Tank.Stats.S90100, 0)
                Return Tank.Stats.S90100
        End Select
    End Function
    ''' <summary>
    ''' Returns the largest of the eight band fields, or 0 when all are zero or negative. The
    ''' private Bar replaces 0 with 1000.
    ''' </summary>
    Private Function FindMaxPlate() As Integer
        Dim max As Integer = 0
        Try

            If S2030 > max Then max = S2030
            If S3040 > max Then max = S3040
            If S4050 > max Then max = S4050
            If S5060 > max Then max = S5060
            If S6070 > max Then max = S6070
            If S7080 > max Then max = S7080
            If S8090 > max Then max = S8090
            If S90100 > max Then max = S90100
        Catch ex As Exception

        End Try

        Return max
    End Function
    ''' <summary>
    ''' Returns 0 for any Val at or below Threshold and Val otherwise. With Threshold 0, both -3 and
    ''' 0 give 0, and 7 gives 7.
    ''' </summary>
    Private Function CheckNegativeStatistic(ByVal Val As Integer, ByVal Threshold As Integer) As Integer
        If Val <= Threshold Then
            Return 0
        Else
            Return Val
        End If
    End Function
    ''' <summary>
    ''' Works like FindVal for the plate and ring counters, but only for bands 2 to 9. It clamps the
    ''' instance field in place, and any other Val returns 0.
    ''' </summary>
    Private Function FindValPlate(ByVal Val As Integer) As Integer
        Select Case Val

            Case 2
                S2030 = CheckNegativeStatistic(S2030, 0)
                Return S2030
            Case 3
                S3040 = CheckNegativeStatistic(S3040, 0)
                Return S3040
            Case 4
                S4050 = CheckNegativeStatistic(S4050, 0)
                Return S4050
            Case 5
                S5060 = CheckNegativeStatistic(S5060, 0)
                Return S5060
            Case 6
                S6070 = CheckNegativeStatistic(S6070, 0)
                Return S6070
            Case 7
                S7080 = CheckNegativeStatistic(S7080, 0)
                Return S7080
            Case 8
                S8090 = CheckNegativeStatistic(S8090, 0)
                Return S8090
            Case 9
                S90100 = CheckNegativeStatistic(S90100, 0)
                Return S90100
        End Select
    End Function
End Class
