' Draws the lower information band of a printed plate page and tests whether a plate or annular
' segment holds any loss value between two thresholds. PlateBorderInfo splits the margin area into
' a top 75% for the plate drawing and a bottom 25% band. In landscape it fills that band with
' logos, the legend and the symbol table, then passes the logo and symbol-table rectangles to
' PrintPlateInfo, which places its text columns relative to them. InBetweenPerPlate and
' InBetweenPerAnnular read the shared TankData structures, checking tracks first and then
' transverse scans or polygons, and return as soon as a value lies in the inclusive range.
Imports System.Drawing.Imaging
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Rebar
Imports System.Drawing.Drawing2D
Imports System.Security.Cryptography
Imports System.Drawing.Printing
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports MilaBex

Partial Public Class Printing

    REM Plate and rendering details

    Private Sub PlateBorderInfo(ByVal landscape As Boolean, ByVal e As PrintPageEventArgs, ByVal g As Graphics, ByVal Row As Integer, ByVal Plate As Integer)

        REM Defines a rect
        Dim MaxDisplayRect As New Rectangle

        REM Top portion of the page where the PlateRendering goes
        MaxDisplayRect.Width = e.MarginBounds.Size.Width
        ' The Double product is rounded to Integer on assignment; with a margin height of 800 the
        ' display area is 600 high, leaving 200 for the bottom band.
        MaxDisplayRect.Height = e.MarginBounds.Size.Height * 0.75
        MaxDisplayRect.X = 0
        MaxDisplayRect.Y = 0

        REM Bottom portion of the page
        If landscape Then
            Dim BottomRect As New Rectangle
            BottomRect.X = 0
            ' The band starts exactly where the display area ends, so with height 800 it spans Y
            ' 600 to 800.
            BottomRect.Y = e.MarginBounds.Size.Height * 0.75
            BottomRect.Height = e.MarginBounds.Size.Height * 0.25
            BottomRect.Width = e.MarginBounds.Size.Width
            g.DrawRectangle(Pens.Black, BottomRect)

            REM Have the SilverLogo
            Dim SilverLogoRect As New RectangleF
            ' The logo is sized at 8% by 4% of the margin area and inset one pixel from the
            ' bottom-right corner of the display area; for 1000 by 800 it is 80 by 32 at X 919, Y
            ' 567.
            SilverLogoRect.Width = e.MarginBounds.Size.Width * 0.08
            SilverLogoRect.Height = e.MarginBounds.Size.Height * 0.04
            SilverLogoRect.X = MaxDisplayRect.Width - SilverLogoRect.Width - 1
            SilverLogoRect.Y = MaxDisplayRect.Bottom - SilverLogoRect.Height - 1
            g.DrawImage(SilverLogo, SilverLogoRect)

            REM This is Client logo, Legend, and Symbol
            REM Draws the Client Logo
            Dim LogoDest As New RectangleF
            ' The client logo sits just inside the band's upper-left corner; for 1000 by 800 it
            ' becomes X 15, Y 601, width 268, height 106.
            LogoDest.X = e.MarginBounds.Size.Width * 0.015
            LogoDest.Y = e.MarginBounds.Size.Height * 0.75 + 1
            LogoDest.Width = e.MarginBounds.Size.Width * 0.27 - 2
            LogoDest.Height = e.MarginBounds.Size.Height * 0.14 - 6


            g.DrawImage(Common.CommonAtt.CompanyLogo, LogoDest)


            REM Trying to move the legend closer to the left edge
            LogoDest.X = 1


            LogoDest.Width = e.MarginBounds.Size.Width * 0.3 - 2

            Dim LegendRect As New Rectangle
            LegendRect.X = 0
            ' The legend fills from just under the logo to the bottom of the margin; for 800 high,
            ' Y is 600 + 106 - 1 = 705 and height is 200 - 106 + 1 = 95, ending at 800.
            LegendRect.Y = e.MarginBounds.Size.Height * 0.75 + LogoDest.Height - 1
            LegendRect.Width = e.MarginBounds.Size.Width * 0.15 - 1
            LegendRect.Height = e.MarginBounds.Size.Height - (e.MarginBounds.Size.Height * 0.75) - LogoDest.Height + 1

            LegendPrint(g, LegendRect)

            g.DrawRectangle(Pens.Black, LegendRect)

            Dim SymbolsTable As New Rectangle
            SymbolsTable.Width = e.MarginBounds.Size.Width * 0.15 - 1
            SymbolsTable.Height = e.MarginBounds.Size.Height - (e.MarginBounds.Size.Height * 0.75) - LogoDest.Height + 1
            ' The symbol table has the same Y and height as the legend and starts at its right
            ' edge, so its Right (298 for width 1000) marks where the text block may begin.
            SymbolsTable.X = LegendRect.Width
            SymbolsTable.Y = e.MarginBounds.Size.Height * 0.75 + LogoDest.Height - 1

            SymbolPrint(g, SymbolsTable)

            g.DrawRectangle(Pens.Black, SymbolsTable)


            ' The widened LogoDest sets the text block's left edge, and SymbolsTable sets its
            ' width and the separator line.
            PrintPlateInfo(e, g, Row, Plate, LogoDest, SymbolsTable)

        End If

        ' The page number is drawn for both orientations, outside the landscape-only band.
        PrintPageNumber(g, e, Location.Bottom_Right)

    End Sub

    ''' <summary>
    ''' Returns True at the first defect whose Loss satisfies Lower &lt;= Loss &lt;= Upper, checking
    ''' tracks, then transverse scans, then the first polygon set; with bounds 20 and 60 a loss of
    ''' 60 matches and 61 does not. The indices are used directly, so they are 0-based.
    ''' </summary>
    Private Function InBetweenPerPlate(ByVal RowIndex As Integer, ByVal PlateIndex As Integer, ByVal LowerThreshold As Integer, ByVal UpperThreshold As Integer) As Boolean
        Dim TankInfo As New TankData

        Dim TrackCount As Integer
        Dim TransverseCount As Integer
        Dim loop1 As Integer
        Dim loop2 As Integer

        Dim NoOfDefects As Integer

        ' These lookups sit outside the main Try, so an out-of-range RowIndex or PlateIndex throws
        ' to the caller instead of showing a message box.
        If TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track Is Nothing Then
            TrackCount = 0
        Else
            Try
                TrackCount = TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track.Length
            Catch ex As Exception
                TrackCount = 0
            End Try
        End If

        If TankData.Tank.Row(RowIndex).Plates(PlateIndex).Transverse Is Nothing Then
            TransverseCount = 0
            ' When neither tracks, transverse scans nor defect polygons exist, the plate counts as
            ' having no in-range defect.
            If TrackCount = 0 AndAlso TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectPoly Is Nothing Then
                Return False
            End If
        Else
            Try
                TransverseCount = TankData.Tank.Row(RowIndex).Plates(PlateIndex).Transverse.Length
            Catch ex As Exception
                TransverseCount = 0
            End Try
        End If

        Dim MaxDefect As Integer = 0

        Try
            Dim i As Integer

            REM First we check the tracks
            For loop1 = 0 To TrackCount - 1
                Try
                    ' A track without a DefectArr throws on Length; the Catch sets the count to 0
                    ' so that track is skipped and the scan goes on.
                    NoOfDefects = TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(loop1).DefectArr.Length
                Catch ex As Exception
                    NoOfDefects = 0
                End Try

                For loop2 = 0 To NoOfDefects - 1
                    ' Both bounds are inclusive, and the first match ends the whole search.
                    If TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(loop1).DefectArr(loop2).Loss >= LowerThreshold AndAlso TankData.Tank.Row(RowIndex).Plates(PlateIndex).Track(loop1).DefectArr(loop2).Loss <= UpperThreshold Then
                        Return True
                    End If
                Next
            Next

            REM Then we check for transverse if track doesn't have what satisfies our criteria
            i = 0
            For i = 0 To TransverseCount - 1

                Try
                    ' Same guard as for tracks: a transverse scan without defects contributes
                    ' nothing.
                    NoOfDefects = TankData.Tank.Row(RowIndex).Plates(PlateIndex).Transverse(i).DefectArr.Length
                Catch ex As Exception
                    NoOfDefects = 0
                End Try

                For loop2 = 0 To NoOfDefects - 1

                    If TankData.Tank.Row(RowIndex).Plates(PlateIndex).Transverse(i).DefectArr(loop2).Loss >= LowerThreshold AndAlso TankData.Tank.Row(RowIndex).Plates(PlateIndex).Transverse(i).DefectArr(loop2).Loss <= UpperThreshold Then
                        Return True
                    End If

                Next
            Next

            Try
                If TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectPoly IsNot Nothing Then
                    Dim Loss As Integer
                    ' Only the first polygon set is scanned here. It is compared against the
                    ' passed thresholds, and any failure in this pass is swallowed, leaving
                    ' the result False.
                    For loop1 = 0 To TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectPoly(0).Poly.Length - 1
                        Loss = TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectPoly(0).Poly(loop1).Loss
                        If MaxDefect < Loss Then
                            MaxDefect = Loss
                        End If

                        If Loss >= LowerThreshold AndAlso Loss <= UpperThreshold Then
                            Return True
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' A failure in the track or transverse loops is shown to the user, then the function
            ' falls through and returns False.
            MsgBox(ex.ToString)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Returns True at the first loss value in the inclusive range for one annular segment. It
    ''' checks annular tracks, then the segment's polygons. AnnularIndex is tested separately
    ''' against two collections, Annular_tracks.Annular and Tank.Annular.r, so a pass runs only
    ''' where the index is within that collection.
    ''' </summary>
    Private Function InBetweenPerAnnular(ByVal AnnularIndex As Integer, ByVal LowerThreshold As Integer, ByVal UpperThreshold As Integer) As Boolean

        Dim TankInfo As New TankData

        Dim AnnularTrackCount As Integer
        Dim PolyCount As Integer

        Dim loop1 As Integer, loop2 As Integer
        Dim NoOfDefects As Integer

        REM Return true if loss is in between Threshold

        If AnnularIndex < TankData.Annular_tracks.Annular.Length Then
            ' An index past the track list, a missing track array or a failing Length all leave
            ' AnnularTrackCount at 0, so the track pass does nothing.
            If TankData.Annular_tracks.Annular(AnnularIndex).Annular_track IsNot Nothing Then
                Try
                    AnnularTrackCount = TankData.Annular_tracks.Annular(AnnularIndex).Annular_track.Length
                Catch ex As Exception
                    AnnularTrackCount = 0
                End Try
            Else
                AnnularTrackCount = 0
            End If
        Else
            AnnularTrackCount = 0
        End If

        ' When the index is past the polygon list, PolyCount keeps its initial 0, so the
        ' polygon pass does nothing.
        If AnnularIndex < TankData.Tank.Annular.r.Length Then
            If TankData.Tank.Annular.r(AnnularIndex).Poly IsNot Nothing Then
                Try
                    PolyCount = TankData.Tank.Annular.r(AnnularIndex).Poly.Length
                Catch ex As Exception
                    PolyCount = 0
                End Try
            Else
                PolyCount = 0
            End If
        End If

        Try

            REM First, we check for Annular tracks
            If AnnularIndex < TankData.Annular_tracks.Annular.Length Then
                ' Each annular track's DefectArr is scanned; a track whose array is missing counts
                ' as having no defects.
                For loop1 = 0 To AnnularTrackCount - 1

                    Try
                        NoOfDefects = TankData.Annular_tracks.Annular(AnnularIndex).Annular_track(loop1).DefectArr.Length
                    Catch ex As Exception
                        NoOfDefects = 0
                    End Try

                    For loop2 = 0 To NoOfDefects - 1
                        If TankData.Annular_tracks.Annular(AnnularIndex).Annular_track(loop1).DefectArr(loop2).Loss >= LowerThreshold AndAlso TankData.Annular_tracks.Annular(AnnularIndex).Annular_track(loop1).DefectArr(loop2).Loss <= UpperThreshold Then
                            Return True
                        End If
                    Next
                Next
            End If

            REM Then check for Annular if track didn't satisfy our criteria
            If AnnularIndex < TankData.Tank.Annular.r.Length Then
                ' The outer loop runs once per polygon, and an in-range loss returns True on the
                ' first pass.
                For loop1 = 0 To PolyCount - 1

                    Try
                        NoOfDefects = TankData.Tank.Annular.r(AnnularIndex).Poly.Length
                    Catch ex As Exception
                        NoOfDefects = 0
                    End Try

                    ' The inner loop walks the segment's whole Poly array and compares each
                    ' polygon's Loss against the inclusive range.
                    For loop2 = 0 To NoOfDefects - 1
                        If TankData.Tank.Annular.r(AnnularIndex).Poly(loop2).Loss >= LowerThreshold AndAlso TankData.Tank.Annular.r(AnnularIndex).Poly(loop2).Loss <= UpperThreshold Then
                            Return True
                        End If
                    Next
                Next
            End If

        Catch ex As Exception
            ' Errors in either pass are reported in a message box and the result is False.
            MsgBox(ex.ToString)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Writes the plate and tank details as label and value text in the band to the right of the
    ''' symbol table. Row and Plate arrive 1-based and are reduced by one after the heading row for
    ''' all array lookups. Rows advance by the bold font's height. Value columns sit at fixed tenths
    ''' of the space between X1 and the margin's right edge.
    ''' </summary>
    Private Sub PrintPlateInfo(ByVal e As PrintPageEventArgs, ByVal g As Graphics, ByVal Row As Integer, ByVal Plate As Integer, ByVal LogoDest As RectangleF, ByVal SymbolRect As Rectangle)
        Dim TankInfo As New TankData

        ' The em size is one seventeenth of the band height, rounded; for a margin height of 800
        ' that is 200 / 17 = 11.76, so 12.
        Dim SmallFont As New Font("Arial", CInt(e.MarginBounds.Size.Height * 0.25 / 17), FontStyle.Regular)
        Dim BoldSmallFont As New Font("Arial", CInt(e.MarginBounds.Size.Height * 0.25 / 17), FontStyle.Bold)

        REM NoteRect is set to contain all the necessary information on defect, plate value, etc. It lies to the
        REM right of Symbol Tables.

        Dim NoteRect As New RectangleF
        Dim X1 As Double
        ' With LogoDest.Width 298, X1 is 327.8, and each column step (1000 - 327.8) / 10 is 67.22,
        ' so offsets 2.2, 4.2 and 6.5 land near 475.7, 610.1 and 764.7.
        X1 = LogoDest.Width * 1.1

        NoteRect.X = X1
        NoteRect.Y = LogoDest.Y
        NoteRect.Height = e.MarginBounds.Size.Height * 0.25
        ' The width is the margin width minus the symbol table's right edge, e.g. 1000 - 298 =
        ' 702. It stays fixed while X moves, and it also sets the length of the separator line.
        NoteRect.Width = e.MarginBounds.Size.Width - SymbolRect.Right

        ' The three modes differ only in the heading row. Each branch ends by converting Row and
        ' Plate to 0-based indices for the lookups below.
        If TankData.Tank.RowPlateNumbering Then
            REM This is the normal Row and Plate numbering
            g.DrawString("Row:", BoldSmallFont, Brushes.Black, NoteRect)

            NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 2.2
            ' The Integer is converted to its string form implicitly by DrawString's String
            ' parameter.
            g.DrawString(Row, SmallFont, Brushes.Black, NoteRect)

            NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 4.2
            g.DrawString("Plate:", BoldSmallFont, Brushes.Black, NoteRect)

            NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 6.5
            g.DrawString(Plate, SmallFont, Brushes.Black, NoteRect)

            Row -= 1
            Plate -= 1

        ElseIf TankData.Tank.RowPlateCUSTOMText Then
            REM This is the case where we are using custom plate numbering
            g.DrawString("Plate ID:", BoldSmallFont, Brushes.Black, NoteRect)

            NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 2.2
            Try
                ' A missing plate or a missing custom text throws, and the empty Catch leaves the
                ' Plate ID value blank.
                g.DrawString(TankData.Tank.Row(Row - 1).Plates(Plate - 1).CustomNumbering, SmallFont, Brushes.Black, NoteRect)
            Catch ex As Exception

            End Try

            Row -= 1
            Plate -= 1

        Else
            REM This is the scenario where we are using the plate numbering

            g.DrawString("Plate:", BoldSmallFont, Brushes.Black, NoteRect)

            NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 2.2

            ' RowPlateToNumber receives the 1-based values, because the decrement comes after it.
            g.DrawString(RowPlateNumberingClass.RowPlateToNumber(Row, Plate), SmallFont, Brushes.Black, NoteRect)

            Row -= 1
            Plate -= 1
        End If


        NoteRect.Y = NoteRect.Y + BoldSmallFont.Height
        NoteRect.X = X1
        g.DrawString("Plate Length (" + Common.CommonAtt.UnitTxt + "):", BoldSmallFont, Brushes.Black, NoteRect)
        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 2.2
        ' These lookups have no Try, so a plate outside TankData.Tank.Row throws to the caller.
        g.DrawString(Forms.FormParent.Measure_Display(TankData.Tank.Row(Row).Plates(Plate).PlateLength), SmallFont, Brushes.Black, NoteRect)


        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 4.2
        g.DrawString("Plate Width (" + Common.CommonAtt.UnitTxt + "):", BoldSmallFont, Brushes.Black, NoteRect)
        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 6.5
        g.DrawString(Forms.FormParent.Measure_Display(TankData.Tank.Row(Row).Plates(Plate).PlateWidth), SmallFont, Brushes.Black, NoteRect)

        NoteRect.Y = NoteRect.Y + BoldSmallFont.Height
        NoteRect.X = X1
        g.DrawString("Orientation:", BoldSmallFont, Brushes.Black, NoteRect)
        Dim Orientation As String
        ' Only an exact "H" prints Horizontal; any other value, including lowercase "h" or an
        ' empty string, prints Vertical.
        If TankData.Tank.Row(Row).Plates(Plate).PlateOrientation = "H" Then
            Orientation = "Horizontal"
        Else
            Orientation = "Vertical"
        End If

        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 2.2
        g.DrawString(Orientation, SmallFont, Brushes.Black, NoteRect)


        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 4.2
        g.DrawString("Scan Method:", BoldSmallFont, Brushes.Black, NoteRect)
        Dim ScanMethod As String
        ' ToUpper makes the test case-insensitive, so "raster" prints Raster; every other value
        ' prints Parallel.
        If TankData.Tank.Row(Row).Plates(Plate).ScanMethod.ToUpper() = "RASTER" Then
            ScanMethod = "Raster"
        Else
            ScanMethod = "Parallel"
        End If


        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 6.5
        g.DrawString(ScanMethod, SmallFont, Brushes.Black, NoteRect)



        Dim DefectLoss As Form1.PlateDefectInfo
        NoteRect.Y = NoteRect.Y + BoldSmallFont.Height
        NoteRect.X = X1
        g.DrawString("Max discontinuity:", BoldSmallFont, Brushes.Black, NoteRect)

        Try
            ' If MaxDefectPerPlate throws, the error is ignored and DefectLoss keeps whatever it
            ' held before the call.
            DefectLoss = Forms.FormParent.MaxDefectPerPlate(Row, Plate)

        Catch ex As Exception

        End Try


        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 2.2
        ' Values above 100 are printed as 100, so a MaxDefect of 130 shows "100".
        If DefectLoss.MaxDefect > 100 Then
            g.DrawString(100, SmallFont, Brushes.Black, NoteRect)
        Else
            g.DrawString(DefectLoss.MaxDefect, SmallFont, Brushes.Black, NoteRect)
        End If
        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 4.2
        g.DrawString("Showing defects from:", BoldSmallFont, Brushes.Black, NoteRect)

        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 6.5

        ' Only the three listed surface values print a label, in red bold; any other value leaves
        ' this column blank.
        Select Case Common.CommonAtt.CurrentSurface_3D
            Case Common.SurfaceType.Both
                g.DrawString(" TOP & BOTTOM", BoldSmallFont, Brushes.Red, NoteRect)
            Case Common.SurfaceType.Bottom
                g.DrawString(" BOTTOM ONLY", BoldSmallFont, Brushes.Red, NoteRect)
            Case Common.SurfaceType.Top
                g.DrawString(" TOP ONLY", BoldSmallFont, Brushes.Red, NoteRect)
        End Select

        NoteRect.Y = NoteRect.Y + BoldSmallFont.Height
        NoteRect.X = X1
        g.DrawString("Lower Threshold:", BoldSmallFont, Brushes.Black, NoteRect)
        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 2.2
        ' The thresholds printed here are the global CommonAtt settings, with a percent sign
        ' appended.
        g.DrawString(Common.CommonAtt.MinLossThreshold & "%", SmallFont, Brushes.Black, NoteRect)

        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 4.2
        g.DrawString("Upper Threshold:", BoldSmallFont, Brushes.Black, NoteRect)
        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 6.5
        g.DrawString(Common.CommonAtt.MaxLossThreshold & "%", SmallFont, Brushes.Black, NoteRect)
        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 7.2
        g.DrawString("(Import Threshold:", BoldSmallFont, Brushes.Black, NoteRect)
        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 9.2
        ' The import threshold is printed further right, at 9.2 tenths, and closes the parenthesis
        ' opened by its label.
        g.DrawString(Common.CommonAtt.importThreshold & "%)", BoldSmallFont, Brushes.Black, NoteRect)

        NoteRect.Y = NoteRect.Y + BoldSmallFont.Height
        NoteRect.X = X1
        g.DrawString("Defect enhancment setting:", BoldSmallFont, Brushes.Black, NoteRect)
        ' The value column here starts at 3 tenths, further right than the 2.2 used for the other
        ' left-hand values.
        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 3
        If Common.CommonAtt.ShowBloatedDefects Then
            g.DrawString(Common.CommonAtt.BloatedDefectSize, BoldSmallFont, Brushes.Black, NoteRect)
        Else
            g.DrawString("Not used", BoldSmallFont, Brushes.Black, NoteRect)
        End If


        ' The separator is drawn one row below the enhancement row and runs from the symbol
        ' table's right edge across NoteRect.Width; for 298 and 702 it ends at 1000. It divides
        ' the plate settings from the tank details.
        g.DrawLine(Pens.Black, SymbolRect.Right, CInt(NoteRect.Y + BoldSmallFont.Height), NoteRect.Width + SymbolRect.Right, CInt(NoteRect.Y + BoldSmallFont.Height))
        NoteRect.Y = NoteRect.Y + BoldSmallFont.Height
        NoteRect.X = X1
        g.DrawString("Tank:", BoldSmallFont, Brushes.Black, NoteRect)
        ' The tank section uses a narrower label column, with values at 1.4 tenths.
        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 1.4
        g.DrawString(TankData.Tank.TankID, SmallFont, Brushes.Black, NoteRect)

        NoteRect.Y = NoteRect.Y + BoldSmallFont.Height
        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 0
        g.DrawString("Date:", BoldSmallFont, Brushes.Black, NoteRect)
        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 1.4
        If TankData.Tank.Row(Row).Plates(Plate).Dates IsNot Nothing Then
            ' Only the text before the first space is printed, so "A B" prints "A". If that first
            ' token is empty, for example when Dates starts with a space, the tank's InspDate is
            ' printed instead. If Dates is Nothing, no value is drawn.
            Dim TempDate() As String = TankData.Tank.Row(Row).Plates(Plate).Dates.Split(" ")
            If TempDate(0) = "" Or TempDate(0) = " " Then
                g.DrawString(TankData.Tank.InspDate, SmallFont, Brushes.Black, NoteRect)
            Else
                g.DrawString(TempDate(0), SmallFont, Brushes.Black, NoteRect)
            End If
        End If

        NoteRect.Y = NoteRect.Y + BoldSmallFont.Height
        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 0
        g.DrawString("Location:", BoldSmallFont, Brushes.Black, NoteRect)
        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 1.4
        g.DrawString(TankData.Tank.Location, SmallFont, Brushes.Black, NoteRect)

        NoteRect.Y = NoteRect.Y + BoldSmallFont.Height
        NoteRect.X = X1
        g.DrawString("Company:", BoldSmallFont, Brushes.Black, NoteRect)
        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 1.4
        g.DrawString(TankData.Tank.Company, SmallFont, Brushes.Black, NoteRect)

        NoteRect.Y = NoteRect.Y + BoldSmallFont.Height
        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 0
        g.DrawString("Client:", BoldSmallFont, Brushes.Black, NoteRect)
        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 1.4
        g.DrawString(TankData.Tank.Client, SmallFont, Brushes.Black, NoteRect)

        ' Y is reset to the block's top and moved down six rows. Operator therefore shares a line
        ' with Tank, and Equipment Serial shares a line with Date, in the right-hand columns.
        NoteRect.Y = LogoDest.Y
        NoteRect.Y = NoteRect.Y + 6 * BoldSmallFont.Height
        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 4.2
        g.DrawString("Operator:", BoldSmallFont, Brushes.Black, NoteRect)
        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 6.5
        Try
            ' An operator value containing a hyphen prints only the part before the first hyphen,
            ' so "AB-123" prints "AB". If splitting fails, the Catch draws the full value.
            Dim TempOperator() As String = TankData.Tank.Operator.Split("-")
            If TempOperator.Length > 1 Then
                g.DrawString(TempOperator(0), SmallFont, Brushes.Black, NoteRect)
            Else
                g.DrawString(TankData.Tank.Operator, SmallFont, Brushes.Black, NoteRect)
            End If

        Catch
            g.DrawString(TankData.Tank.Operator, SmallFont, Brushes.Black, NoteRect)
        End Try

        NoteRect.Y = NoteRect.Y + BoldSmallFont.Height
        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 4.2
        g.DrawString("Equipment Serial:", BoldSmallFont, Brushes.Black, NoteRect)
        NoteRect.X = X1 + (e.MarginBounds.Size.Width - X1) / 10 * 6.5
        g.DrawString(TankData.Tank.EquipmentSerial, SmallFont, Brushes.Black, NoteRect)

        ' Both fonts are created on every call and released here once all text is drawn.
        SmallFont.Dispose()
        BoldSmallFont.Dispose()


    End Sub
End Class
