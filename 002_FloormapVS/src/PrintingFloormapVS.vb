' Drives a multi-page tank report as a state machine that runs once per PrintPage event: each call
' draws one page, stores the next page number in shared fields, and sets e.HasMorePages so the
' print document calls again. nextPage picks the section: 0 cover, 1 whole tank, 2 max track, 3
' layout, 4 the PrintSymbols page, 5 top/bottom identification, 6 plate lists, 7 patch list, 8 and
' 9 UT prove-up lists, 10 through PageMax the annular views, and anything else the plate pages.
' When a section finishes, the next enabled section is taken in that same fixed order from the
' Common.CommonAtt print flags. Counters such as TankCount, TypeCount, TypeCountAnnular, RowCount
' and PlateCount step through the sub-pages of a section. With CountPagesOnly set, the graphic
' drawing calls are skipped but the same transitions run, so the page sequence can be walked
' without output. The job ends at the L4 label, which resets nextPage to 0 and clears
' HasMorePages.
Imports System.Drawing.Printing

Partial Public Class Printing

    ''' <summary>
    ''' Prints one page per call. All progress lives in class fields rather than locals, so calls
    ''' must arrive in order within one job. A job starts through the first-page block only while
    ''' NotFirstPage is False. RowCount and PlateCount are one-based: every array access subtracts
    ''' 1, so they must be at least 1 before plate pages are reached.
    ''' </summary>
    Public Sub PrintTank(ByRef e As PrintPageEventArgs, ByVal CountPagesOnly As Boolean)
        Try
            ' Counts every call, including count-only runs and the call that ends the job.
            CurrentPageNumber += 1
            ' Forces a collection of generations 0 through 2 before every page. The end-of-job
            ' paths call GC.Collect() again.
            GC.Collect(2)
            ' FF is used only for the FillControl call on Picturebox1, which every end-of-job path
            ' makes with the same arguments.
            Dim FF As New FillGraphicData
            Dim Tnk As New TankData

            '-------------------------------------
            DocTank.OriginAtMargins = True
            ' Each call starts in portrait. The cases below switch to landscape for graphic pages
            ' and back to portrait for list pages.
            e.PageSettings.Landscape = False
            ' PlateNumberingPrinting is cleared on every call. It is raised again only when the
            ' layout page is picked as the first page, or while Case 3 draws the layout page.
            Common.CommonAtt.PlateNumberingPrinting = False
            ' C counts the enabled per-annular page kinds, from 0 to 4, and scales the number of
            ' page numbers reserved for annulars.
            Dim C As Integer = 0
            If Common.CommonAtt.PrintPlateTopAndBottom Then C += 1
            If Common.CommonAtt.PrintPlateTop Then C += 1
            If Common.CommonAtt.PrintPlateBottom Then C += 1
            If Common.CommonAtt.PrintPlateAnnularList Then C += 1
            Dim Page1, PageMax As Integer
            Try
                ' Annular pages are numbered from 10 upward. For example, with r holding 4 entries
                ' and C = 2, PageMax = 10 + 3 * 2 - 1 = 15: pages 10 to 15 are annular pages and
                ' the plate pages start at 16. With C = 0, or only one entry in r, PageMax is 9.
                ' The range Case 10 To PageMax is then empty, and page 10 falls to Case Else, the
                ' plate pages.
                PageMax = 10 + ((TankData.Tank.Annular.r.Length - 1) * C) - 1 '1 for the first page
            Catch ex As Exception
                ' Any failure reading the annular arrays, such as a missing Annular or r, leaves
                ' PageMax at 10, so exactly one annular page number exists.
                PageMax = 10
            End Try
            ' Runs only while NotFirstPage is False, that is, at the start of a job. It picks the
            ' first section in the fixed order: cover, whole tank, max track, layout, symbols,
            ' identification, plate list, patch list, UT list, annulars, plates. Every branch sets
            ' NotFirstPage, so later calls skip this block and go straight to the Select on
            ' nextPage.
            If Not NotFirstPage Then 'print all pages including tank.
                If Common.CommonAtt.PrintCover Then
                    e.PageSettings.Landscape = False
                    nextPage = 0
                    NotFirstPage = True 'locks change
                ElseIf Common.CommonAtt.PrintCompleteTank Then
                    e.PageSettings.Landscape = True
                    nextPage = 1
                    NotFirstPage = True 'locks change
                    ' Chooses the first whole-tank view: 0 for combined top and bottom, 1 for top
                    ' only, 2 for bottom only. Each test also requires TankCount to be at or below
                    ' its target, so a higher value left over is never lowered. If no test
                    ' matches, TankCount keeps its value.
                    If Common.CommonAtt.PrintPlateTopAndBottom And TankCount = 0 Then
                        TankCount = 0
                    ElseIf Common.CommonAtt.PrintTankTop And TankCount = 0 Then
                        TankCount = 1
                    ElseIf Common.CommonAtt.PrintTankBottom And (TankCount = 0 Or TankCount = 1) Then
                        TankCount = 2
                    End If
                ElseIf Common.CommonAtt.PrintMaxTrack Then
                    e.PageSettings.Landscape = True
                    nextPage = 2
                    NotFirstPage = True 'locks change
                ElseIf Common.CommonAtt.PrintLayout Then
                    e.PageSettings.Landscape = True
                    nextPage = 3
                    Common.CommonAtt.PlateNumberingPrinting = True
                    NotFirstPage = True 'locks change
                Else
                    Common.CommonAtt.PlateNumberingPrinting = False
                    If Common.CommonAtt.PrintSymbols Then
                        e.PageSettings.Landscape = True
                        nextPage = 4
                        NotFirstPage = True 'locks change
                    ElseIf Common.CommonAtt.PrintTankIdentifyTopBottom Then
                        nextPage = 5
                        e.PageSettings.Landscape = True
                        NotFirstPage = True 'locks change
                    ElseIf Common.CommonAtt.PrintPlateList Then
                        e.PageSettings.Landscape = False
                        nextPage = 6
                        ' Only the list and annular branches raise HasMorePages here. In every
                        ' branch, the Select below still draws the chosen first page within this
                        ' same call, and that case sets HasMorePages itself.
                        e.HasMorePages = True
                        NotFirstPage = True 'locks change
                    ElseIf Common.CommonAtt.PrintPatchPlateList Then
                        e.PageSettings.Landscape = False
                        nextPage = 7
                        e.HasMorePages = True
                        NotFirstPage = True 'locks change
                    ElseIf Common.CommonAtt.PrintUTProveUPList Then
                        e.PageSettings.Landscape = False
                        nextPage = 8
                        e.HasMorePages = True
                        NotFirstPage = True 'locks change
                    ElseIf Common.CommonAtt.PrintAnnulars Then
                        e.PageSettings.Landscape = True
                        nextPage = 10
                        e.HasMorePages = True
                        NotFirstPage = True 'locks change
                    ElseIf Common.CommonAtt.PrintPlates _
                        Or Common.CommonAtt.PrintPlateDefectList _
                        Or Common.CommonAtt.PrintVacPlate Or Common.CommonAtt.PrintPatchList Then
                        ' Plate pages are reached through PageMax + 1, which falls into Case Else.
                        ' TypeCount is not set in this block, so the first plate page uses
                        ' whatever mode TypeCount already holds.
                        nextPage = PageMax + 1
                        NotFirstPage = True 'locks change
                    Else
                        'End of pages
                        nextPage = 0
                        ' With nothing selected, nextPage 0 still sends the Select below into Case
                        ' 0. That case draws the cover unless counting, finds no further section,
                        ' and ends the job at L4.
                        e.HasMorePages = False
                        NotFirstPage = True 'locks change
                        ' FillControl runs with these arguments at every point in this method
                        ' where the job ends.
                        FF.FillControl(Picturebox1, True, False, False)
                        e.PageSettings.Landscape = False
                        GC.Collect()
                    End If
                End If
            End If
            ' Dispatches on the page number left by the previous call or by the first-page block.
            ' Each case draws its page and then does one of three things: keeps nextPage for
            ' another page of the same section, moves it to the next enabled section, or ends at
            ' L4.
            Select Case nextPage
                Case 0 'Print cover
                    ' The cover is drawn in portrait. Landscape is set afterwards, and the
                    ' following graphic sections keep it while list sections reset portrait
                    ' themselves.
                    e.PageSettings.Landscape = False
                    If Not CountPagesOnly Then
                        PrintCover(e)
                    End If
                    NotFirstPage = True
                    e.PageSettings.Landscape = True
                    ' Chain after the cover: the first enabled section in the fixed order becomes
                    ' nextPage. Only the plate branches assign TypeCount, which fixes the first
                    ' page type for each plate.
                    If Common.CommonAtt.PrintCompleteTank Then
                        nextPage = 1
                        e.PageSettings.Landscape = True
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintMaxTrack Then
                        nextPage = 2
                        e.PageSettings.Landscape = True
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintLayout Then
                        nextPage = 3
                        e.PageSettings.Landscape = True
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintSymbols Then
                        nextPage = 4
                        e.PageSettings.Landscape = True
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintTankIdentifyTopBottom Then
                        nextPage = 5
                        e.PageSettings.Landscape = True
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPlateList Then
                        e.PageSettings.Landscape = False
                        nextPage = 6
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPatchPlateList Then
                        e.PageSettings.Landscape = False
                        nextPage = 7
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintUTProveUPList Then
                        e.PageSettings.Landscape = False
                        nextPage = 8
                        e.HasMorePages = True
                        NotFirstPage = True 'locks change
                    ElseIf Common.CommonAtt.PrintAnnulars Then
                        e.PageSettings.Landscape = True
                        nextPage = 10

                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPlates Then
                        e.PageSettings.Landscape = True
                        nextPage = PageMax + 1
                        e.HasMorePages = True
                        If Common.CommonAtt.PrintPlateTopAndBottom Then
                            TypeCount = 0
                        ElseIf Common.CommonAtt.PrintVacPlate Then
                            TypeCount = 1
                        ElseIf Common.CommonAtt.PrintPlateDefectList And Common.CommonAtt.PrintPlateTopAndBottom Then
                            e.PageSettings.Landscape = False
                            TypeCount = 2
                        ElseIf Common.CommonAtt.PrintPatchList Then
                            e.PageSettings.Landscape = False
                            TypeCount = 3
                        ElseIf Common.CommonAtt.PrintPlateTop Then
                            e.PageSettings.Landscape = True
                            TypeCount = 4
                        ElseIf Common.CommonAtt.PrintPlateBottom Then
                            e.PageSettings.Landscape = True
                            TypeCount = 5
                        End If
                    ElseIf Common.CommonAtt.PrintVacPlate Then
                        e.PageSettings.Landscape = True
                        TypeCount = 1
                        nextPage = PageMax + 1
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPlateDefectList And Common.CommonAtt.PrintPlateTopAndBottom Then
                        e.PageSettings.Landscape = False
                        TypeCount = 2
                        nextPage = PageMax + 1
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPatchList Then
                        e.PageSettings.Landscape = False
                        TypeCount = 3
                        nextPage = PageMax + 1
                        e.HasMorePages = True
                    Else
                        ' No section follows the cover, so the job ends through L4 in this same
                        ' call.
                        nextPage = 0
                        e.HasMorePages = False
                        FF.FillControl(Picturebox1, True, False, False)
                        NotFirstPage = True
                        e.PageSettings.Landscape = False
                        GC.Collect()
                        GoTo L4
                    End If
                    ' Every case returns on its own. Execution continues to L4 only through an
                    ' explicit GoTo, or by falling out of the Select at the end of the annular or
                    ' plate sections.
                    Exit Sub
                Case 1 'Print whole tank'
                    e.PageSettings.Landscape = True
                    ' ShowMaxTrack is saved and switched off so the whole-tank drawing leaves out
                    ' the track. It is written back after drawing, even when only counting.
                    Dim tempb3D As Boolean = Common.CommonAtt.ShowMaxTrack
                    Common.CommonAtt.ShowMaxTrack = False 'to avoid printing the track

                    If Not CountPagesOnly Then
                        ' TankCount picks the surface for this whole-tank page. CurrentSurface_3D
                        ' and the surface caption are set for the PrintWholeTank call, and
                        ' CurrentSurface_3D goes back to its saved value right after, so the
                        ' user's displayed surface survives printing.
                        If TankCount = 0 Then
                            Dim temp3D As Common.SurfaceType = Common.CommonAtt.CurrentSurface_3D
                            Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Both
                            Common.CommonAtt.PrintoutSurfaceText = "Top and Bottom"
                            PrintWholeTank(e)
                            Common.CommonAtt.CurrentSurface_3D = temp3D
                        End If
                        If TankCount = 1 Then
                            Dim temp3D As Common.SurfaceType = Common.CommonAtt.CurrentSurface_3D
                            Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Top
                            Common.CommonAtt.PrintoutSurfaceText = "ONLY Top"
                            PrintWholeTank(e)
                            Common.CommonAtt.CurrentSurface_3D = temp3D
                        End If
                        If TankCount = 2 Then
                            Dim temp3D As Common.SurfaceType = Common.CommonAtt.CurrentSurface_3D
                            Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Bottom
                            Common.CommonAtt.PrintoutSurfaceText = "ONLY Bottom"
                            PrintWholeTank(e)
                            Common.CommonAtt.CurrentSurface_3D = temp3D
                        End If
                    End If
                    Common.CommonAtt.ShowMaxTrack = tempb3D
                    NotFirstPage = True 'locks change
                    ' The whole-tank surface flags are overwritten from the plate top and bottom
                    ' flags. From here on, the plate choices decide which extra surface pages of
                    ' the whole tank follow.
                    Common.CommonAtt.PrintTankTop = Common.CommonAtt.PrintPlateTop
                    Common.CommonAtt.PrintTankBottom = Common.CommonAtt.PrintPlateBottom
                    ' Steps TankCount through 0, 1 and 2 while nextPage stays at 1. Example: with
                    ' plate top and bottom both chosen and a start at 0, the combined view prints
                    ' and TankCount becomes 1. Top prints next; the top test then fails because it
                    ' needs 0, so the bottom test sets 2. Bottom prints, and on that call no test
                    ' is true, so the chain moves to the next section. TankCount is left at its
                    ' last value.
                    If Common.CommonAtt.PrintTankTop And TankCount = 0 Then 'top and bottom
                        'then we are printing both top and bottom(done by painting at e time)
                        e.HasMorePages = True
                        TankCount = 1
                    ElseIf Common.CommonAtt.PrintTankBottom And (TankCount = 0 Or TankCount = 1) Then
                        e.HasMorePages = True
                        TankCount = 2
                    Else
                        ' ShowMaxTrack is written back after every whole-tank page, including
                        ' this last one.
                        Common.CommonAtt.ShowMaxTrack = tempb3D
                        ' The whole tank is finished, so the chain starts at max track and follows
                        ' the same fixed order.
                        If Common.CommonAtt.PrintMaxTrack Then
                            nextPage = 2
                            e.HasMorePages = True
                        ElseIf Common.CommonAtt.PrintLayout Then
                            nextPage = 3
                            e.HasMorePages = True
                        ElseIf Common.CommonAtt.PrintSymbols Then
                            nextPage = 4
                            e.PageSettings.Landscape = True
                            e.HasMorePages = True
                        ElseIf Common.CommonAtt.PrintTankIdentifyTopBottom Then
                            e.PageSettings.Landscape = True
                            nextPage = 5
                            e.HasMorePages = True
                        ElseIf Common.CommonAtt.PrintPlateList Then
                            e.PageSettings.Landscape = False
                            nextPage = 6
                            e.HasMorePages = True
                        ElseIf Common.CommonAtt.PrintPatchPlateList Then
                            e.PageSettings.Landscape = False
                            nextPage = 7
                            e.HasMorePages = True
                        ElseIf Common.CommonAtt.PrintUTProveUPList Then
                            e.PageSettings.Landscape = False
                            nextPage = 8
                            e.HasMorePages = True
                            NotFirstPage = True
                        ElseIf Common.CommonAtt.PrintAnnulars Then
                            e.PageSettings.Landscape = True
                            nextPage = 10
                            e.HasMorePages = True
                        ElseIf Common.CommonAtt.PrintPlates Then
                            e.PageSettings.Landscape = True
                            nextPage = PageMax + 1
                            e.HasMorePages = True
                            If Common.CommonAtt.PrintPlateTopAndBottom Then
                                TypeCount = 0
                            ElseIf Common.CommonAtt.PrintVacPlate Then
                                TypeCount = 1
                            ElseIf Common.CommonAtt.PrintPlateDefectList And Common.CommonAtt.PrintPlateTopAndBottom Then
                                e.PageSettings.Landscape = False
                                TypeCount = 2
                            ElseIf Common.CommonAtt.PrintPatchList Then
                                e.PageSettings.Landscape = False
                                TypeCount = 3
                            ElseIf Common.CommonAtt.PrintPlateTop Then
                                e.PageSettings.Landscape = True
                                TypeCount = 4
                            ElseIf Common.CommonAtt.PrintPlateBottom Then
                                e.PageSettings.Landscape = True
                                TypeCount = 5
                            End If
                        ElseIf Common.CommonAtt.PrintVacPlate Then
                            e.PageSettings.Landscape = True
                            TypeCount = 1
                            nextPage = PageMax + 1
                            e.HasMorePages = True
                        ElseIf Common.CommonAtt.PrintPlateDefectList And Common.CommonAtt.PrintPlateTopAndBottom Then
                            e.PageSettings.Landscape = False
                            TypeCount = 2
                            nextPage = PageMax + 1
                            e.HasMorePages = True
                        ElseIf Common.CommonAtt.PrintPatchList Then
                            e.PageSettings.Landscape = False
                            TypeCount = 3
                            nextPage = PageMax + 1
                            e.HasMorePages = True
                        Else
                            nextPage = 0
                            e.HasMorePages = False
                            FF.FillControl(Picturebox1, True, False, False)
                            NotFirstPage = True
                            e.PageSettings.Landscape = False
                            GC.Collect()
                            GoTo L4
                        End If
                    End If
                    Exit Sub
                Case 2 'Max track printing
                    e.PageSettings.Landscape = True
                    Dim tempb3D As Boolean = Common.CommonAtt.ShowMaxTrack
                    ' ShowMaxTrack and ShowMaxTrackPrint are on only for this page. Afterwards
                    ' ShowMaxTrackPrint is cleared and ShowMaxTrack restored, whether or not
                    ' drawing took place.
                    Common.CommonAtt.ShowMaxTrack = True
                    Common.CommonAtt.ShowMaxTrackPrint = True
                    If Not CountPagesOnly Then
                        ' Patches, UT prove-ups and picture references are hidden for this
                        ' drawing. DrawPatchesOnTanks copies PrintPatchesOnTank only after it has
                        ' been set False, so both end up off. All four saved values are restored
                        ' after PrintWholeTank returns.
                        Dim TempDrawPatches3D As Boolean = Common.CommonAtt.DrawPatchesOnTanks
                        Dim Tempaa3D As Boolean = Common.CommonAtt.PrintPatchesOnTank
                        Dim Tempbb3D As Boolean = Common.CommonAtt.DrawUTProveUps
                        Dim Tempcc3D As Boolean = Common.CommonAtt.Show_Picture_references
                        Common.CommonAtt.PrintPatchesOnTank = False
                        Common.CommonAtt.DrawPatchesOnTanks = Common.CommonAtt.PrintPatchesOnTank
                        Common.CommonAtt.DrawUTProveUps = False
                        Common.CommonAtt.Show_Picture_references = False
                        PrintWholeTank(e)
                        Common.CommonAtt.PrintPatchesOnTank = Tempaa3D
                        Common.CommonAtt.DrawUTProveUps = Tempbb3D
                        Common.CommonAtt.Show_Picture_references = Tempcc3D
                        Common.CommonAtt.DrawPatchesOnTanks = TempDrawPatches3D
                    End If
                    Common.CommonAtt.ShowMaxTrackPrint = False
                    Common.CommonAtt.ShowMaxTrack = tempb3D
                    NotFirstPage = True
                    ' Max track is done, so the chain continues from layout onward.
                    If Common.CommonAtt.PrintLayout Then
                        nextPage = 3
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintSymbols Then
                        nextPage = 4
                        e.PageSettings.Landscape = True
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintTankIdentifyTopBottom Then
                        e.PageSettings.Landscape = True
                        nextPage = 5
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPlateList Then
                        e.PageSettings.Landscape = False
                        nextPage = 6
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPatchPlateList Then
                        e.PageSettings.Landscape = False
                        nextPage = 7
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintUTProveUPList Then
                        e.PageSettings.Landscape = False
                        nextPage = 8
                        e.HasMorePages = True
                        NotFirstPage = True

                    ElseIf Common.CommonAtt.PrintAnnulars Then
                        e.PageSettings.Landscape = True
                        nextPage = 10
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPlates Then
                        e.PageSettings.Landscape = True
                        nextPage = PageMax + 1
                        e.HasMorePages = True
                        If Common.CommonAtt.PrintPlateTopAndBottom Then
                            TypeCount = 0
                        ElseIf Common.CommonAtt.PrintVacPlate Then
                            TypeCount = 1
                        ElseIf Common.CommonAtt.PrintPlateDefectList And Common.CommonAtt.PrintPlateTopAndBottom Then
                            e.PageSettings.Landscape = False
                            TypeCount = 2
                        ElseIf Common.CommonAtt.PrintPatchList Then
                            e.PageSettings.Landscape = False
                            TypeCount = 3
                        ElseIf Common.CommonAtt.PrintPlateTop Then
                            e.PageSettings.Landscape = True
                            TypeCount = 4
                        ElseIf Common.CommonAtt.PrintPlateBottom Then
                            e.PageSettings.Landscape = True
                            TypeCount = 5
                        End If
                    ElseIf Common.CommonAtt.PrintVacPlate Then
                        e.PageSettings.Landscape = True
                        TypeCount = 1
                        nextPage = PageMax + 1
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPlateDefectList And Common.CommonAtt.PrintPlateTopAndBottom Then
                        e.PageSettings.Landscape = False
                        TypeCount = 2
                        nextPage = PageMax + 1
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPatchList Then
                        e.PageSettings.Landscape = False
                        TypeCount = 3
                        nextPage = PageMax + 1
                        e.HasMorePages = True
                    Else
                        nextPage = 0
                        e.HasMorePages = False
                        FF.FillControl(Picturebox1, True, False, False)
                        e.PageSettings.Landscape = False
                        GC.Collect()
                        GoTo L4
                    End If
                    Exit Sub
                Case 3
                    e.PageSettings.Landscape = True
                    ' PlateNumberingPrinting is raised around PrintLayoutTank and cleared
                    ' afterwards. The same four overlay settings are saved, turned off for the
                    ' drawing and restored, as on the max track page.
                    Common.CommonAtt.PlateNumberingPrinting = True
                    If Not CountPagesOnly Then
                        Dim tempPrintPatchesOnTank As Boolean = Common.CommonAtt.PrintPatchesOnTank
                        Dim temp3D As Boolean = Common.CommonAtt.DrawPatchesOnTanks
                        Dim Tempbb3D As Boolean = Common.CommonAtt.DrawUTProveUps
                        Dim Tempcc3D As Boolean = Common.CommonAtt.Show_Picture_references
                        Common.CommonAtt.PrintPatchesOnTank = False
                        Common.CommonAtt.DrawUTProveUps = False
                        Common.CommonAtt.Show_Picture_references = False
                        Common.CommonAtt.DrawPatchesOnTanks = False
                        PrintLayoutTank(e)
                        Common.CommonAtt.PrintPatchesOnTank = tempPrintPatchesOnTank
                        Common.CommonAtt.DrawUTProveUps = Tempbb3D
                        Common.CommonAtt.Show_Picture_references = Tempcc3D
                        Common.CommonAtt.DrawPatchesOnTanks = temp3D
                    End If
                    NotFirstPage = True
                    Common.CommonAtt.PlateNumberingPrinting = False
                    ' Layout is done, so the chain continues from the symbols page onward.
                    If Common.CommonAtt.PrintSymbols Then
                        e.PageSettings.Landscape = True
                        nextPage = 4
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintTankIdentifyTopBottom Then
                        e.PageSettings.Landscape = True
                        nextPage = 5
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPlateList Then
                        e.PageSettings.Landscape = False
                        nextPage = 6
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPatchPlateList Then
                        e.PageSettings.Landscape = False
                        nextPage = 7
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintUTProveUPList Then
                        e.PageSettings.Landscape = False
                        nextPage = 8
                        e.HasMorePages = True
                        NotFirstPage = True

                    ElseIf Common.CommonAtt.PrintAnnulars Then
                        e.PageSettings.Landscape = True
                        nextPage = 10
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPlates Then
                        e.PageSettings.Landscape = True
                        nextPage = PageMax + 1
                        e.HasMorePages = True
                        If Common.CommonAtt.PrintPlateTopAndBottom Then
                            TypeCount = 0
                        ElseIf Common.CommonAtt.PrintVacPlate Then
                            TypeCount = 1
                        ElseIf Common.CommonAtt.PrintPlateDefectList And Common.CommonAtt.PrintPlateTopAndBottom Then
                            e.PageSettings.Landscape = False
                            TypeCount = 2
                        ElseIf Common.CommonAtt.PrintPatchList Then
                            e.PageSettings.Landscape = False
                            TypeCount = 3
                        ElseIf Common.CommonAtt.PrintPlateTop Then
                            e.PageSettings.Landscape = True
                            TypeCount = 4
                        ElseIf Common.CommonAtt.PrintPlateBottom Then
                            e.PageSettings.Landscape = True
                            TypeCount = 5
                        End If
                    ElseIf Common.CommonAtt.PrintVacPlate Then
                        e.PageSettings.Landscape = True
                        TypeCount = 1
                        nextPage = PageMax + 1
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPlateDefectList And Common.CommonAtt.PrintPlateTopAndBottom Then
                        e.PageSettings.Landscape = False
                        TypeCount = 2
                        nextPage = PageMax + 1
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPatchList Then
                        e.PageSettings.Landscape = False
                        TypeCount = 3
                        nextPage = PageMax + 1
                        e.HasMorePages = True
                    Else
                        nextPage = 0
                        e.HasMorePages = False
                        FF.FillControl(Picturebox1, True, False, False)
                        NotFirstPage = True
                        e.PageSettings.Landscape = False
                        GC.Collect()
                        GoTo L4
                    End If
                    Exit Sub
                Case 4
                    e.PageSettings.Landscape = True
                    '******************limits the printing of APP in case there is no more data
                    Dim TBF As Boolean = Common.CommonAtt.ShowMaxTrack
                    Common.CommonAtt.ShowMaxTrack = False '25May2022_0945
                    If Not CountPagesOnly Then
                        ' The overlay settings are switched off only for the PrintAPPTank call and
                        ' restored from these saved copies right after.
                        Dim tempa3D As Boolean = Common.CommonAtt.PrintPatchesOnTank
                        Dim tempb3D As Boolean = Common.CommonAtt.DrawPatchesOnTanks
                        Dim tempbb3D As Boolean = Common.CommonAtt.DrawUTProveUps
                        Dim tempcc3D As Boolean = Common.CommonAtt.Show_Picture_references
                        Common.CommonAtt.PrintPatchesOnTank = False

                        Common.CommonAtt.DrawUTProveUps = False
                        Common.CommonAtt.Show_Picture_references = False
                        Common.CommonAtt.DrawPatchesOnTanks = False
                        PrintAPPTank(e)
                        Common.CommonAtt.PrintPatchesOnTank = tempa3D
                        Common.CommonAtt.DrawUTProveUps = tempbb3D
                        Common.CommonAtt.Show_Picture_references = tempcc3D
                        Common.CommonAtt.DrawPatchesOnTanks = tempb3D
                    End If
                    Common.CommonAtt.ShowMaxTrack = TBF
                    '*****************here is where it ends
                    e.PageSettings.Landscape = True
                    NotFirstPage = True

                    ' The symbols page is done, so the chain continues from the identification
                    ' page onward.
                    If Common.CommonAtt.PrintTankIdentifyTopBottom Then
                        e.PageSettings.Landscape = True
                        nextPage = 5
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPlateList Then
                        e.PageSettings.Landscape = False
                        nextPage = 6
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPatchPlateList Then
                        e.PageSettings.Landscape = False
                        nextPage = 7
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintUTProveUPList Then
                        e.PageSettings.Landscape = False
                        nextPage = 8
                        e.HasMorePages = True
                        NotFirstPage = True
                    ElseIf Common.CommonAtt.PrintAnnulars Then
                        e.PageSettings.Landscape = True
                        nextPage = 10
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPlates Then
                        e.PageSettings.Landscape = True
                        nextPage = PageMax + 1
                        e.HasMorePages = True
                        If Common.CommonAtt.PrintPlateTopAndBottom Then
                            TypeCount = 0
                        ElseIf Common.CommonAtt.PrintVacPlate Then
                            TypeCount = 1
                        ElseIf Common.CommonAtt.PrintPlateDefectList And Common.CommonAtt.PrintPlateTopAndBottom Then
                            e.PageSettings.Landscape = False
                            TypeCount = 2
                        ElseIf Common.CommonAtt.PrintPatchList Then
                            e.PageSettings.Landscape = False
                            TypeCount = 3
                        ElseIf Common.CommonAtt.PrintPlateTop Then
                            e.PageSettings.Landscape = True
                            TypeCount = 4
                        ElseIf Common.CommonAtt.PrintPlateBottom Then
                            e.PageSettings.Landscape = True
                            TypeCount = 5
                        End If
                    ElseIf Common.CommonAtt.PrintVacPlate Then
                        e.PageSettings.Landscape = True
                        TypeCount = 1
                        nextPage = PageMax + 1
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPlateDefectList And Common.CommonAtt.PrintPlateTopAndBottom Then
                        e.PageSettings.Landscape = False
                        TypeCount = 2
                        nextPage = PageMax + 1
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPatchList Then
                        e.PageSettings.Landscape = False
                        TypeCount = 3
                        nextPage = PageMax + 1
                        e.HasMorePages = True
                    Else
                        nextPage = 0
                        e.HasMorePages = False
                        FF.FillControl(Picturebox1, True, False, False)
                        NotFirstPage = True
                        e.PageSettings.Landscape = False
                        GC.Collect()
                        GoTo L4
                    End If
                    Exit Sub
                Case 5
                    e.PageSettings.Landscape = True
                    ' ShowMaxTrack is turned off for the identification page and restored from TB
                    ' after drawing.
                    Dim TB As Boolean = Common.CommonAtt.ShowMaxTrack
                    Common.CommonAtt.ShowMaxTrack = False
                    Dim temp3D As Common.SurfaceType = Common.CommonAtt.CurrentSurface_3D
                    ' For the identification page, CurrentSurface_3D is switched to
                    ' IdentifyTopBottom and PrintTankIdentifyTopBottomInformation is raised around
                    ' the PrintWholeTank call. Both go back to their previous state afterwards, so
                    ' later whole-tank drawing sees the normal settings.
                    Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.IdentifyTopBottom
                    Common.CommonAtt.PrintTankIdentifyTopBottomInformation = True
                    If Not CountPagesOnly Then
                        Dim Tempaa3D As Boolean = Common.CommonAtt.PrintPatchesOnTank
                        Dim TempB3D As Boolean = Common.CommonAtt.DrawPatchesOnTanks
                        Dim Tempbb3D As Boolean = Common.CommonAtt.DrawUTProveUps
                        Dim Tempcc3D As Boolean = Common.CommonAtt.Show_Picture_references
                        Common.CommonAtt.PrintPatchesOnTank = False
                        Common.CommonAtt.DrawUTProveUps = False
                        Common.CommonAtt.Show_Picture_references = False
                        Common.CommonAtt.DrawPatchesOnTanks = False
                        PrintWholeTank(e)
                        Common.CommonAtt.PrintPatchesOnTank = Tempaa3D
                        Common.CommonAtt.DrawUTProveUps = Tempbb3D
                        Common.CommonAtt.Show_Picture_references = Tempcc3D
                        Common.CommonAtt.DrawPatchesOnTanks = TempB3D
                    End If
                    Common.CommonAtt.PrintTankIdentifyTopBottomInformation = False
                    Common.CommonAtt.ShowMaxTrack = TB
                    NotFirstPage = True
                    Common.CommonAtt.CurrentSurface_3D = temp3D

                    ' Identification is done, so the chain continues from the plate list onward.
                    If Common.CommonAtt.PrintPlateList Then
                        e.PageSettings.Landscape = False
                        nextPage = 6
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPatchPlateList Then
                        e.PageSettings.Landscape = False
                        nextPage = 7
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintUTProveUPList Then
                        e.PageSettings.Landscape = False
                        nextPage = 8
                        e.HasMorePages = True
                        NotFirstPage = True
                    ElseIf Common.CommonAtt.PrintAnnulars Then
                        e.PageSettings.Landscape = True
                        nextPage = 10
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPlates Then
                        e.PageSettings.Landscape = True
                        nextPage = PageMax + 1
                        e.HasMorePages = True
                        If Common.CommonAtt.PrintPlateTopAndBottom Then
                            TypeCount = 0
                        ElseIf Common.CommonAtt.PrintVacPlate Then
                            TypeCount = 1
                        ElseIf Common.CommonAtt.PrintPlateDefectList And Common.CommonAtt.PrintPlateTopAndBottom Then
                            e.PageSettings.Landscape = False
                            TypeCount = 2
                        ElseIf Common.CommonAtt.PrintPatchList Then
                            e.PageSettings.Landscape = False
                            TypeCount = 3
                        ElseIf Common.CommonAtt.PrintPlateTop Then
                            e.PageSettings.Landscape = True
                            TypeCount = 4
                        ElseIf Common.CommonAtt.PrintPlateBottom Then
                            e.PageSettings.Landscape = True
                            TypeCount = 5
                        End If
                    ElseIf Common.CommonAtt.PrintVacPlate Then
                        e.PageSettings.Landscape = True
                        TypeCount = 1
                        nextPage = PageMax + 1
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPlateDefectList And Common.CommonAtt.PrintPlateTopAndBottom Then
                        e.PageSettings.Landscape = False
                        TypeCount = 2
                        nextPage = PageMax + 1
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPatchList Then
                        e.PageSettings.Landscape = False
                        TypeCount = 3
                        nextPage = PageMax + 1
                        e.HasMorePages = True
                    Else
                        nextPage = 0
                        e.HasMorePages = False
                        FF.FillControl(Picturebox1, True, False, False)
                        NotFirstPage = True
                        e.PageSettings.Landscape = False
                        GC.Collect()
                        GoTo L4
                    End If
                    Exit Sub
                Case 6 'Print plate list
                    e.PageSettings.Landscape = False
                    ' Two lists run in sequence on nextPage 6: first the plate list until it is
                    ' done, then the annular plate list. FinishedPlateList marks the switch. Both
                    ' list routines are called even when only counting, because
                    ' PlateListMorePages, read right after each call, decides whether that list
                    ' continues on another page.
                    If FinishedPlateList = False Then
                        'The plates printed here  do not show any thickness information, but they give you the names of the plates to date.
                        PrintPlateList(e)
                        ' The list overflowed. The page number stays at 6 and the flag is cleared
                        ' before returning, so the next call starts from a fresh value.
                        If PlateListMorePages Then
                            nextPage = 6
                            e.HasMorePages = True
                            PlateListMorePages = False
                            Exit Sub
                        Else
                            ' The plate list is finished. If the tank has three or more annular
                            ' plates and AppruancesCheck is set, the call returns with nextPage
                            ' still 6, and the next call prints the annular plate list. Otherwise
                            ' the annular list is skipped and the chain below picks the next
                            ' section on this call.
                            FinishedPlateList = True
                            e.HasMorePages = True 'to avoid infinite reruns
                            PlateListMorePages = False 'so it skips the let condition below
                            If TankData.Tank.Annular.NoOfPlates >= 3 And Common.CommonAtt.AppruancesCheck Then
                                Exit Sub
                            End If
                        End If
                    Else
                        ' Annular plate list pages repeat on nextPage 6 until PlateListMorePages
                        ' comes back False.
                        PrintAnnularPlateList(e)
                        If PlateListMorePages Then
                            nextPage = 6
                            e.HasMorePages = True
                            PlateListMorePages = False 'so it skips the let condition below
                            Dim temp As Integer = Common.CommonAtt.PrintPageCount
                            Exit Sub
                        Else
                            Dim temp As Integer = Common.CommonAtt.PrintPageCount
                            FinishedPlateList = True
                            ' HasMorePages is cleared here, but the chain below sets it again
                            ' whenever another section is enabled.
                            e.HasMorePages = False 'to avoid infinite reruns
                            PlateListMorePages = False 'so it skips the let condition below
                        End If
                    End If
                    ' The plate lists are done, so the chain continues from the patch plate list
                    ' onward.
                    If Common.CommonAtt.PrintPatchPlateList Then
                        e.PageSettings.Landscape = False
                        nextPage = 7
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintUTProveUPList Then
                        e.PageSettings.Landscape = False
                        nextPage = 8
                        e.HasMorePages = True
                        NotFirstPage = True
                    ElseIf Common.CommonAtt.PrintAnnulars Then
                        e.PageSettings.Landscape = True
                        nextPage = 10
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPlates Then
                        e.PageSettings.Landscape = True
                        nextPage = PageMax + 1
                        e.HasMorePages = True
                        If Common.CommonAtt.PrintPlateTopAndBottom Then
                            TypeCount = 0
                        ElseIf Common.CommonAtt.PrintVacPlate Then
                            TypeCount = 1
                        ElseIf Common.CommonAtt.PrintPlateDefectList And Common.CommonAtt.PrintPlateTopAndBottom Then
                            e.PageSettings.Landscape = False
                            TypeCount = 2
                        ElseIf Common.CommonAtt.PrintPatchList Then
                            e.PageSettings.Landscape = False
                            TypeCount = 3
                        ElseIf Common.CommonAtt.PrintPlateTop Then
                            e.PageSettings.Landscape = True
                            TypeCount = 4
                        ElseIf Common.CommonAtt.PrintPlateBottom Then
                            e.PageSettings.Landscape = True
                            TypeCount = 5
                        End If
                    ElseIf Common.CommonAtt.PrintVacPlate Then
                        e.PageSettings.Landscape = True
                        TypeCount = 1
                        nextPage = PageMax + 1
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPlateDefectList And Common.CommonAtt.PrintPlateTopAndBottom Then
                        e.PageSettings.Landscape = False
                        TypeCount = 2
                        nextPage = PageMax + 1
                        e.HasMorePages = True
                    ElseIf Common.CommonAtt.PrintPatchList Then
                        e.PageSettings.Landscape = False
                        TypeCount = 3
                        nextPage = PageMax + 1
                        e.HasMorePages = True
                    Else
                        nextPage = 0
                        e.HasMorePages = False
                        FF.FillControl(Picturebox1, True, False, False)
                        NotFirstPage = True
                        e.PageSettings.Landscape = False
                        GC.Collect()
                        GoTo L4
                    End If
                    Exit Sub
                Case 7
                    e.PageSettings.Landscape = False
                    ' PrintPatchPlateInfo runs even when counting, since its PlateListMorePages
                    ' result decides whether the patch list repeats on nextPage 7. The flag is not
                    ' cleared by this case.
                    PrintPatchPlateInfo(e, e.Graphics)
                    If PlateListMorePages Then
                        nextPage = 7
                        e.HasMorePages = True
                    Else
                        e.HasMorePages = False
                        ' The patch list is done, so the chain continues from the UT prove-up list
                        ' onward.
                        If Common.CommonAtt.PrintUTProveUPList Then
                            e.PageSettings.Landscape = False
                            nextPage = 8
                            e.HasMorePages = True
                            NotFirstPage = True
                        ElseIf Common.CommonAtt.PrintAnnulars Then
                            e.PageSettings.Landscape = True
                            nextPage = 10
                            e.HasMorePages = True
                        ElseIf Common.CommonAtt.PrintPlates Then
                            e.PageSettings.Landscape = True
                            nextPage = PageMax + 1
                            e.HasMorePages = True
                            If Common.CommonAtt.PrintPlateTopAndBottom Then
                                TypeCount = 0
                            ElseIf Common.CommonAtt.PrintVacPlate Then
                                TypeCount = 1
                            ElseIf Common.CommonAtt.PrintPlateDefectList And Common.CommonAtt.PrintPlateTopAndBottom Then
                                e.PageSettings.Landscape = False
                                TypeCount = 2
                            ElseIf Common.CommonAtt.PrintPatchList Then
                                e.PageSettings.Landscape = False
                                TypeCount = 3
                            ElseIf Common.CommonAtt.PrintPlateTop Then
                                e.PageSettings.Landscape = True
                                TypeCount = 4
                            ElseIf Common.CommonAtt.PrintPlateBottom Then
                                e.PageSettings.Landscape = True
                                TypeCount = 5
                            End If
                        ElseIf Common.CommonAtt.PrintVacPlate Then
                            e.PageSettings.Landscape = True
                            TypeCount = 1
                            nextPage = PageMax + 1
                            e.HasMorePages = True
                        ElseIf Common.CommonAtt.PrintPlateDefectList And Common.CommonAtt.PrintPlateTopAndBottom Then
                            e.PageSettings.Landscape = False
                            TypeCount = 2
                            nextPage = PageMax + 1
                            e.HasMorePages = True
                        ElseIf Common.CommonAtt.PrintPatchList Then
                            e.PageSettings.Landscape = False
                            TypeCount = 3
                            nextPage = PageMax + 1
                            e.HasMorePages = True
                        Else
                            nextPage = 0
                            e.HasMorePages = False
                            FF.FillControl(Picturebox1, True, False, False)
                            NotFirstPage = True
                            e.PageSettings.Landscape = False
                            GC.Collect()
                            GoTo L4
                        End If
                    End If
                    Exit Sub
                Case 8
                    e.PageSettings.Landscape = False
                    ' Two passes on nextPage 8. PrintUTProveUPInfo runs with True until no more
                    ' pages are reported, then FinishedAnnularsVerification is set and the calls
                    ' continue with False.
                    If Not FinishedAnnularsVerification Then
                        PrintUTProveUPInfo(e, True)
                        Dim temp As Integer = Common.CommonAtt.PrintPageCount
                        If PlateListMorePages Then
                            nextPage = 8
                            e.HasMorePages = True
                        Else
                            ' The True pass is complete. The page number stays at 8 and
                            ' PlateListMorePages is set True, so the next call begins the False
                            ' pass instead of moving on.
                            FinishedAnnularsVerification = True
                            nextPage = 8
                            PlateListMorePages = True
                            e.HasMorePages = True
                        End If
                    Else
                        PrintUTProveUPInfo(e, False)
                        If PlateListMorePages Then
                            nextPage = 8
                            e.HasMorePages = True
                            Dim temp As Integer = Common.CommonAtt.PrintPageCount
                        Else
                            ' The False pass is done, so the chain continues from the annulars
                            ' onward.
                            If Common.CommonAtt.PrintAnnulars Then
                                e.PageSettings.Landscape = True
                                nextPage = 10
                                e.HasMorePages = True
                            ElseIf Common.CommonAtt.PrintPlates Then
                                e.PageSettings.Landscape = True
                                nextPage = PageMax + 1
                                e.HasMorePages = True
                                If Common.CommonAtt.PrintPlateTopAndBottom Then
                                    TypeCount = 0
                                ElseIf Common.CommonAtt.PrintVacPlate Then
                                    TypeCount = 1
                                ElseIf Common.CommonAtt.PrintPlateDefectList And Common.CommonAtt.PrintPlateTopAndBottom Then
                                    e.PageSettings.Landscape = False
                                    TypeCount = 2
                                ElseIf Common.CommonAtt.PrintPatchList Then
                                    e.PageSettings.Landscape = False
                                    TypeCount = 3
                                ElseIf Common.CommonAtt.PrintPlateTop Then
                                    e.PageSettings.Landscape = True
                                    TypeCount = 4
                                ElseIf Common.CommonAtt.PrintPlateBottom Then
                                    e.PageSettings.Landscape = True
                                    TypeCount = 5
                                End If
                            ElseIf Common.CommonAtt.PrintVacPlate Then
                                e.PageSettings.Landscape = True
                                TypeCount = 1
                                nextPage = PageMax + 1
                                e.HasMorePages = True
                            ElseIf Common.CommonAtt.PrintPlateDefectList And Common.CommonAtt.PrintPlateTopAndBottom Then
                                e.PageSettings.Landscape = False
                                TypeCount = 2
                                nextPage = PageMax + 1
                                e.HasMorePages = True
                            ElseIf Common.CommonAtt.PrintPatchList Then
                                e.PageSettings.Landscape = False
                                TypeCount = 3
                                nextPage = PageMax + 1
                                e.HasMorePages = True
                            Else
                                nextPage = 0
                                e.HasMorePages = False
                                FF.FillControl(Picturebox1, True, False, False)
                                NotFirstPage = True
                                e.PageSettings.Landscape = False
                                GC.Collect()
                                GoTo L4
                            End If
                        End If
                    End If
                    Exit Sub
                Case 9
                    e.PageSettings.Landscape = False
                    ' Runs the False pass of the UT list, like the second half of Case 8. If more
                    ' pages follow, the continuation goes to nextPage 8, where
                    ' FinishedAnnularsVerification decides which pass runs.
                    PrintUTProveUPInfo(e, False)
                    If PlateListMorePages Then
                        nextPage = 8
                        e.HasMorePages = True
                    Else
                        ' Cleared here, but set again by any branch below that finds a further
                        ' enabled section.
                        e.HasMorePages = False
                        If Common.CommonAtt.PrintAnnulars Then
                            e.PageSettings.Landscape = True
                            nextPage = 10
                            e.HasMorePages = True
                        ElseIf Common.CommonAtt.PrintPlates Then
                            e.PageSettings.Landscape = True
                            nextPage = PageMax + 1
                            e.HasMorePages = True
                            If Common.CommonAtt.PrintPlateTopAndBottom Then
                                TypeCount = 0
                            ElseIf Common.CommonAtt.PrintVacPlate Then
                                TypeCount = 1
                            ElseIf Common.CommonAtt.PrintPlateDefectList And Common.CommonAtt.PrintPlateTopAndBottom Then
                                e.PageSettings.Landscape = False
                                TypeCount = 2
                            ElseIf Common.CommonAtt.PrintPatchList Then
                                e.PageSettings.Landscape = False
                                TypeCount = 3
                            ElseIf Common.CommonAtt.PrintPlateTop Then
                                e.PageSettings.Landscape = True
                                TypeCount = 4
                            ElseIf Common.CommonAtt.PrintPlateBottom Then
                                e.PageSettings.Landscape = True
                                TypeCount = 5
                            End If
                        ElseIf Common.CommonAtt.PrintVacPlate Then
                            e.PageSettings.Landscape = True
                            TypeCount = 1
                            nextPage = PageMax + 1
                            e.HasMorePages = True
                        ElseIf Common.CommonAtt.PrintPlateDefectList And Common.CommonAtt.PrintPlateTopAndBottom Then
                            e.PageSettings.Landscape = False
                            TypeCount = 2
                            nextPage = PageMax + 1
                            e.HasMorePages = True
                        ElseIf Common.CommonAtt.PrintPatchList Then
                            e.PageSettings.Landscape = False
                            TypeCount = 3
                            nextPage = PageMax + 1
                            e.HasMorePages = True
                        Else
                            nextPage = 0
                            e.HasMorePages = False
                            FF.FillControl(Picturebox1, True, False, False)
                            NotFirstPage = True
                            e.PageSettings.Landscape = False
                            GC.Collect()
                            GoTo L4
                        End If
                    End If
                    Exit Sub
                Case 10 To PageMax
                    ' One annular view per call, by one of two schemes. AllAnnulars walks every
                    ' annular in order, moving CurrentAnnular, AnnularIndex and PrintAnnularIndex
                    ' together. Otherwise the PrintableAnnulars array, indexed by AnnularNumber,
                    ' lists the annulars to print. TypeCountAnnular picks the view of the current
                    ' annular: 0 both surfaces, 1 defect list for both, 2 top, 3 top defects, 4
                    ' bottom, 5 bottom defects.
                    e.PageSettings.Landscape = True
                    DocTank.OriginAtMargins = True
                    If Common.CommonAtt.AllAnnulars Then
                        '20080211 fast forward to the first annular with defects
                        If Not Common.CommonAtt.Ignore_Threshold Then
                            Try
                                Dim InBetweenTmp As Boolean = False
                                While Not InBetweenTmp
                                    ' The check uses CurrentAnnular, while the drawing below uses
                                    ' AnnularIndex. Both start equal, and the skip loop moves them
                                    ' in step.
                                    InBetweenTmp = InBetweenPerAnnular(Common.CommonAtt.CurrentAnnular, Common.CommonAtt.MinLossThreshold, Common.CommonAtt.MaxLossThreshold)
                                    If InBetweenTmp = False Then
                                        Common.CommonAtt.PrintAnnularIndex += 1
                                        Common.CommonAtt.CurrentAnnular += 1
                                        Common.CommonAtt.AnnularIndex += 1
                                        ' Skipping stops once PrintAnnularIndex + 9 exceeds
                                        ' PageMax; for example, with PageMax 15, an index of 7
                                        ' gives 16. The annular indexes return to 0 and nextPage
                                        ' moves past PageMax. Then either plates print in this
                                        ' same call through GoTo AP, or printing ends with
                                        ' HasMorePages False.
                                        If Common.CommonAtt.PrintAnnularIndex + 9 > PageMax Then
                                            If Common.CommonAtt.PrintPlates Then
                                                Common.CommonAtt.CurrentAnnular = 0
                                                Common.CommonAtt.AnnularIndex = 0
                                                nextPage = PageMax + 1
                                                e.HasMorePages = True
                                                GoTo AP
                                            Else
                                                Common.CommonAtt.CurrentAnnular = 0
                                                Common.CommonAtt.AnnularIndex = 0
                                                nextPage = PageMax + 1
                                                e.HasMorePages = False
                                                Exit Sub
                                            End If
                                        End If
                                    Else
                                        Exit While
                                    End If
                                End While
                            Catch ex1 As Exception
                                ' A failure in the skip loop is shown in a message box, and
                                ' printing continues with whichever annular the indexes point at.
                                MsgBox(ex1.ToString)
                            End Try
                        End If
                        Try
                            ' Graphic views 0, 2 and 4 draw PrintAnnular, PrintBorder and
                            ' AnnularBorder only when not counting. List views 1, 3 and 5 always
                            ' call PrintAnnularDefectList; a True result returns without changing
                            ' TypeCountAnnular or nextPage, so the same list continues on the next
                            ' page. Each view sets CurrentSurface_3D and leaves it set.
                            Select Case TypeCountAnnular 'there are 5 possible print options this is stored in TypeCount
                                Case 0 'Print both top and bottom
                                    Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Both
                                    If Not CountPagesOnly Then
                                        PrintAnnular(e, Common.CommonAtt.AnnularIndex)
                                        PrintBorder(e, True)
                                        AnnularBorder(e)
                                    End If
                                Case 1 'Print annular defects
                                    Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Both
                                    If PrintAnnularDefectList(e, Common.CommonAtt.AnnularIndex) Then
                                        e.HasMorePages = True
                                        Exit Sub
                                    End If
                                Case 2 'Print Top
                                    Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Top
                                    If Not CountPagesOnly Then
                                        PrintAnnular(e, Common.CommonAtt.AnnularIndex)
                                        PrintBorder(e, True)
                                        AnnularBorder(e)
                                    End If
                                Case 3 'Print Top defects
                                    Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Top
                                    If PrintAnnularDefectList(e, Common.CommonAtt.AnnularIndex) Then
                                        e.HasMorePages = True
                                        Exit Sub
                                    End If
                                Case 4 'Print Bottom
                                    Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Bottom
                                    If Not CountPagesOnly Then
                                        PrintAnnular(e, Common.CommonAtt.AnnularIndex)
                                        PrintBorder(e, True)
                                        AnnularBorder(e)
                                    End If
                                Case 5 'Print Bottom defects
                                    Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Bottom
                                    If PrintAnnularDefectList(e, Common.CommonAtt.AnnularIndex) Then
                                        e.HasMorePages = True
                                        Exit Sub
                                    End If
                            End Select
                        Catch ex As Exception

                        End Try
                        ' An exception from any view is ignored by the empty Catch above, so a
                        ' failing page still advances the sequence below.
                        NotFirstPage = True 'locks change
                        ' Picks the next view of the same annular. Each test fires only if the
                        ' current view is earlier than its target, so views advance in the order 0
                        ' to 5 and disabled ones are passed over. PrintAnnularIndex and nextPage
                        ' each rise by one. Example with PrintPlateTop and PrintPlateBottom but no
                        ' annular list: after view 2 the top test fails, since it needs 0 or 1,
                        ' and the bottom test gives view 4. After view 4 nothing matches and the
                        ' annular is finished.
                        If Common.CommonAtt.PrintPlateAnnularList And Common.CommonAtt.PrintPlateTopAndBottom And TypeCountAnnular = 0 Then
                            e.PageSettings.Landscape = False
                            TypeCountAnnular = 1
                            Common.CommonAtt.PrintAnnularIndex += 1
                            nextPage += 1
                            e.HasMorePages = True
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPlateTop And (TypeCountAnnular = 0 Or TypeCountAnnular = 1) Then
                            e.PageSettings.Landscape = True
                            TypeCountAnnular = 2
                            Common.CommonAtt.PrintAnnularIndex += 1
                            nextPage += 1
                            e.HasMorePages = True
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPlateAnnularList And Common.CommonAtt.PrintPlateTop And (TypeCountAnnular = 0 Or TypeCountAnnular = 1 Or TypeCountAnnular = 2) Then
                            e.PageSettings.Landscape = False
                            TypeCountAnnular = 3
                            Common.CommonAtt.PrintAnnularIndex += 1
                            nextPage += 1
                            e.HasMorePages = True
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPlateBottom And (TypeCountAnnular = 0 Or TypeCountAnnular = 1 Or TypeCountAnnular = 2 Or TypeCountAnnular = 3) Then
                            e.PageSettings.Landscape = True
                            TypeCountAnnular = 4
                            Common.CommonAtt.PrintAnnularIndex += 1
                            nextPage += 1
                            e.HasMorePages = True
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPlateAnnularList And Common.CommonAtt.PrintPlateBottom And (TypeCountAnnular = 0 Or TypeCountAnnular = 1 Or TypeCountAnnular = 2 Or TypeCountAnnular = 3 Or TypeCountAnnular = 4) Then
                            e.PageSettings.Landscape = False
                            TypeCountAnnular = 5
                            Common.CommonAtt.PrintAnnularIndex += 1
                            nextPage += 1
                            e.HasMorePages = True
                            Exit Sub
                        Else 'End of e annular, reset
                            ' End of this annular. TypeCountAnnular returns to the first enabled
                            ' view, with priority combined, then top, then bottom, and the three
                            ' annular indexes move to the next annular.
                            If Common.CommonAtt.PrintPlateTopAndBottom Then
                                TypeCountAnnular = 0
                            ElseIf Common.CommonAtt.PrintPlateTop Then
                                TypeCountAnnular = 2
                            ElseIf Common.CommonAtt.PrintPlateBottom Then
                                TypeCountAnnular = 4
                            Else
                                TypeCountAnnular = 0
                            End If
                            e.PageSettings.Landscape = True
                            Common.CommonAtt.PrintAnnularIndex += 1
                            Common.CommonAtt.CurrentAnnular += 1
                            Common.CommonAtt.AnnularIndex += 1


                            ' More annulars follow while PrintAnnularIndex + 9 stays below PageMax
                            ' and PrintAnnulars is set. For example, PageMax 15 with
                            ' PrintAnnularIndex now 5 gives 14 < 15, so nextPage advances and
                            ' another annular page follows.
                            If Common.CommonAtt.PrintAnnularIndex + 9 < PageMax AndAlso Common.CommonAtt.PrintAnnulars Then
                                nextPage += 1
                                e.HasMorePages = True
                                Exit Sub
                            Else
                                ' Otherwise the annular indexes reset and printing moves to the
                                ' plate pages, or the job ends. In the ending case no Exit Sub
                                ' runs: control falls past these Ifs to the reset lines after them
                                ' and on to L4.
                                If Common.CommonAtt.PrintPlates Then
                                    Common.CommonAtt.CurrentAnnular = 0
                                    Common.CommonAtt.AnnularIndex = 0
                                    nextPage = PageMax + 1
                                    e.HasMorePages = True
                                    Exit Sub
                                Else
                                    nextPage = 0
                                    e.HasMorePages = False
                                    FF.FillControl(Picturebox1, True, False, False)
                                    NotFirstPage = True
                                    e.PageSettings.Landscape = True
                                    GC.Collect()
                                End If
                            End If
                        End If
                    Else
                        Try
                            ' Selected annulars: the entry is turned into a zero-based index by
                            ' subtracting 1, and the page number is derived from it. For example,
                            ' an entry of 3 gives PrintAnnularIndex 2 and nextPage 9 + 2 + 1 = 12.
                            ' A failure here, such as AnnularNumber past the end of the array, is
                            ' ignored, and the current indexes are used.
                            Common.CommonAtt.PrintAnnularIndex = (Common.CommonAtt.PrintableAnnulars(Common.CommonAtt.AnnularNumber)) - 1
                            Common.CommonAtt.AnnularIndex = Common.CommonAtt.PrintAnnularIndex
                            nextPage = 9 + Common.CommonAtt.PrintAnnularIndex + 1
                        Catch ex As Exception

                        End Try
                        Try
                            ' Same six views as in the all-annulars branch, but drawn for
                            ' PrintAnnularIndex instead of AnnularIndex.
                            Select Case TypeCountAnnular 'there are 5 possible print options this is stored in TypeCount
                                Case 0 'Print both top and bottom
                                    Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Both
                                    If Not CountPagesOnly Then
                                        PrintAnnular(e, Common.CommonAtt.PrintAnnularIndex)
                                        PrintBorder(e, True)
                                        AnnularBorder(e)
                                    End If
                                Case 1 'Print annular defects
                                    Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Both
                                    If PrintAnnularDefectList(e, Common.CommonAtt.PrintAnnularIndex) Then
                                        e.HasMorePages = True
                                        Exit Sub
                                    End If
                                Case 2 'Print Top
                                    Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Top
                                    If Not CountPagesOnly Then
                                        PrintAnnular(e, Common.CommonAtt.PrintAnnularIndex)
                                        PrintBorder(e, True)
                                        AnnularBorder(e)
                                    End If
                                Case 3 'Print Top defects
                                    Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Top
                                    If PrintAnnularDefectList(e, Common.CommonAtt.PrintAnnularIndex) Then
                                        e.HasMorePages = True
                                        Exit Sub
                                    End If
                                Case 4 'Print Bottom
                                    Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Bottom
                                    If Not CountPagesOnly Then
                                        PrintAnnular(e, Common.CommonAtt.PrintAnnularIndex)
                                        PrintBorder(e, True)
                                        AnnularBorder(e)
                                    End If
                                Case 5 'Print Bottom defects
                                    Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Bottom
                                    If PrintAnnularDefectList(e, Common.CommonAtt.PrintAnnularIndex) Then
                                        e.HasMorePages = True
                                        Exit Sub
                                    End If
                            End Select
                        Catch ex As Exception

                        End Try
                        NotFirstPage = True 'locks change
                        ' Same view sequence as in the all-annulars branch. The nextPage
                        ' increments here are overwritten on the next call, which recomputes
                        ' nextPage from PrintableAnnulars.
                        If Common.CommonAtt.PrintPlateAnnularList And Common.CommonAtt.PrintPlateTopAndBottom And TypeCountAnnular = 0 Then
                            e.PageSettings.Landscape = False
                            TypeCountAnnular = 1
                            Common.CommonAtt.PrintAnnularIndex += 1
                            nextPage += 1
                            e.HasMorePages = True
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPlateTop And (TypeCountAnnular = 0 Or TypeCountAnnular = 1) Then
                            e.PageSettings.Landscape = True
                            TypeCountAnnular = 2
                            Common.CommonAtt.PrintAnnularIndex += 1
                            nextPage += 1
                            e.HasMorePages = True
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPlateAnnularList And Common.CommonAtt.PrintPlateTop And (TypeCountAnnular = 0 Or TypeCountAnnular = 1 Or TypeCountAnnular = 2) Then
                            e.PageSettings.Landscape = False
                            TypeCountAnnular = 3
                            Common.CommonAtt.PrintAnnularIndex += 1
                            nextPage += 1
                            e.HasMorePages = True
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPlateBottom And (TypeCountAnnular = 0 Or TypeCountAnnular = 1 Or TypeCountAnnular = 2 Or TypeCountAnnular = 3) Then
                            e.PageSettings.Landscape = True
                            TypeCountAnnular = 4
                            Common.CommonAtt.PrintAnnularIndex += 1
                            nextPage += 1
                            e.HasMorePages = True
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPlateAnnularList And Common.CommonAtt.PrintPlateBottom And (TypeCountAnnular = 0 Or TypeCountAnnular = 1 Or TypeCountAnnular = 2 Or TypeCountAnnular = 3 Or TypeCountAnnular = 4) Then
                            e.PageSettings.Landscape = False
                            TypeCountAnnular = 5
                            Common.CommonAtt.PrintAnnularIndex += 1
                            nextPage += 1
                            e.HasMorePages = True
                            Exit Sub
                        Else 'End of one annular, reset
                            ' End of one selected annular. AnnularNumber moves to the next entry
                            ' and CurrentAnnular follows the advanced PrintAnnularIndex.
                            ' TypeCountAnnular resets with the same priority as above.
                            Common.CommonAtt.AnnularNumber += 1
                            Common.CommonAtt.PrintAnnularIndex += 1
                            Common.CommonAtt.CurrentAnnular = Common.CommonAtt.PrintAnnularIndex
                            e.PageSettings.Landscape = True
                            If Common.CommonAtt.PrintPlateTopAndBottom Then
                                TypeCountAnnular = 0
                            ElseIf Common.CommonAtt.PrintPlateTop Then
                                TypeCountAnnular = 2
                            ElseIf Common.CommonAtt.PrintPlateBottom Then
                                TypeCountAnnular = 4
                            Else
                                TypeCountAnnular = 0
                            End If
                            Try
                                ' The next entry is read without subtracting 1, but the next call
                                ' recomputes the index from the same entry. So this read works as
                                ' the end-of-list test: reading past the end of PrintableAnnulars
                                ' throws, and the Catch moves on to plate pages or ends the job.
                                Common.CommonAtt.PrintAnnularIndex = (Common.CommonAtt.PrintableAnnulars(Common.CommonAtt.AnnularNumber))
                                NotFirstPage = True 'locks change
                                e.HasMorePages = True
                                Exit Sub
                            Catch ex As Exception
                                If Common.CommonAtt.PrintPlates Then
                                    Common.CommonAtt.CurrentAnnular = 0
                                    Common.CommonAtt.AnnularIndex = 0
                                    nextPage = PageMax + 1
                                    e.HasMorePages = True
                                    Exit Sub
                                Else
                                    nextPage = 0
                                    e.HasMorePages = False
                                    FF.FillControl(Picturebox1, True, False, False)
                                    NotFirstPage = True
                                    e.PageSettings.Landscape = True
                                    GC.Collect()
                                    Exit Sub
                                End If
                            End Try
                        End If
                    End If
                    ' Reached only when the all-annulars branch ends the job without plate pages.
                    ' These steps repeat the end-of-job reset, then control falls out of the
                    ' Select to L4.
                    nextPage = 0
                    e.PageSettings.Landscape = True
                    FF.FillControl(Picturebox1, True, False, False)
                    NotFirstPage = True
                    e.PageSettings.Landscape = True
                    GC.Collect()
                Case Else
' Plate pages. Entered for any nextPage not matched by the numbered cases, or by GoTo AP from the
' annular skip loop. AllPlates walks every plate using the one-based RowCount and PlateCount;
' otherwise only the plates listed in Common.CommonAtt.SP are printed.
AP:
        e.PageSettings.Landscape = True
        DocTank.OriginAtMargins = True
        ' Everything in the all-plates branch sits in one Try, and any exception ends the job at
        ' L4.
        If Common.CommonAtt.AllPlates Then
            Try
                Dim InBetween As Boolean = False

                '20080211 fast forward to the first plate with defects
                If Not Common.CommonAtt.Ignore_Threshold Then
                    ' Skips forward to a plate whose loss lies within the thresholds, or whose
                    ' Vacuum array has more than one entry. A missing or unreadable Vacuum counts
                    ' as 0.
                    Try
                        While Not InBetween
                            InBetween = InBetweenPerPlate(RowCount - 1, PlateCount - 1, Common.CommonAtt.MinLossThreshold, Common.CommonAtt.MaxLossThreshold)
                            Dim Vacuum As Integer
                            If Not TankData.Tank.Row(RowCount - 1).Plates(PlateCount - 1).Vacuum Is Nothing Then
                                Try
                                    Vacuum = TankData.Tank.Row(RowCount - 1).Plates(PlateCount - 1).Vacuum.Length
                                Catch ex As Exception
                                    Vacuum = 0
                                End Try
                            Else
                                Vacuum = 0
                            End If
                            ' A plate stops the skip when InBetween is True or Vacuum exceeds 1.
                            ' For example, a plate with no loss in range but a Vacuum array of
                            ' length 2 is still printed.
                            If Not InBetween AndAlso Vacuum <= 1 Then
                                ' Row wrap: after the last plate of a row, PlateCount returns to
                                ' LoPlate and RowCount moves on; in a row of 12 plates, PlateCount
                                ' 12 wraps to the next row. With 5 rows, RowCount 6 meets 6 >= 5 +
                                ' 1 and printing ends with HasMorePages False.
                                If PlateCount >= TankData.Tank.Row(RowCount - 1).Plates.Length Then
                                    PlateCount = LoPlate
                                    RowCount += 1
                                Else
                                    PlateCount += 1
                                End If
                                If RowCount >= TankData.Tank.Row.Length + 1 Then
                                    e.HasMorePages = False
                                    Exit Sub
                                End If
                            Else
                                Exit While
                            End If
                        End While
                    Catch ex As Exception

                    End Try
                Else
                    'Print every plate even though there is no defect
                    Try
                        While Not InBetween
                            ' With the threshold ignored, plates still go through
                            ' InBetweenPerPlate, but with a lower bound of 0, and vacuum data
                            ' plays no part. An exception in either skip loop is ignored and the
                            ' current plate is used.
                            InBetween = InBetweenPerPlate(RowCount - 1, PlateCount - 1, 0, Common.CommonAtt.MaxLossThreshold)
                            If Not InBetween Then
                                If PlateCount >= TankData.Tank.Row(RowCount - 1).Plates.Length Then
                                    PlateCount = LoPlate
                                    RowCount += 1
                                Else
                                    PlateCount += 1
                                End If
                                If RowCount >= TankData.Tank.Row.Length + 1 Then
                                    e.HasMorePages = False
                                    Exit Sub
                                End If
                            Else
                                Exit While
                            End If
                        End While
                    Catch ex As Exception

                    End Try
                End If
                ' TypeCount cycles through the pages of one plate: 0 both surfaces, 1 vacuum, 2
                ' defect list, 3 patch list, 4 top, 41 top defects, 5 bottom, 51 bottom defects. A
                ' case that returns has set the next TypeCount for the same plate. A case that
                ' falls out of the Select has finished the plate, and the code after the Select
                ' resets TypeCount and moves to the next plate.
                Select Case TypeCount 'there are 5 possible print options this is stored in TypeCount
                    Case 0 'Print both top and bottom
                        Try
                            If Common.CommonAtt.PrintPlates Then
                                Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Both
                                If Not CountPagesOnly Then
                                    PrintPlate(e, RowCount, PlateCount)
                                End If
                            End If
                        Catch ex As Exception
                            MsgBox(ex.ToString)
                        End Try
                        ' After the combined page, the next enabled page type for this plate is
                        ' chosen, and the call returns to print it.
                        nextPage += 1
                        e.HasMorePages = True
                        If Common.CommonAtt.PrintVacPlate Then
                            TypeCount = 1
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPlateDefectList And Common.CommonAtt.PrintPlateTopAndBottom Then
                            e.PageSettings.Landscape = False
                            TypeCount = 2
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPatchList Then
                            e.PageSettings.Landscape = False
                            TypeCount = 3
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPlateTop Then
                            e.PageSettings.Landscape = True
                            TypeCount = 4
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPlateBottom Then
                            e.PageSettings.Landscape = True
                            TypeCount = 5
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPlates Then
                            e.PageSettings.Landscape = True
                            If Common.CommonAtt.PrintPlateTopAndBottom Then TypeCount = 0
                            If Common.CommonAtt.PrintPlateTop Then 'there is top print 
                                e.PageSettings.Landscape = True
                                TypeCount = 4
                            End If
                            If Common.CommonAtt.PrintPlateBottom Then 'there is top print 
                                e.PageSettings.Landscape = True
                                TypeCount = 5
                            End If
                        End If
                    Case 1 'Print vacuum plates
                        Try
                            If Common.CommonAtt.PrintVacPlate Then
                                Dim Vacuun As Integer

                                Try
                                    Vacuun = TankData.Tank.Row(RowCount - 1).Plates(PlateCount - 1).Vacuum.Length
                                Catch ex As Exception

                                End Try
                                ' The vacuum page is drawn only when not counting, and it is still
                                ' counted as a page through the nextPage increment below.
                                If Not CountPagesOnly Then
                                    PrintVacPlate(e, RowCount, PlateCount)
                                End If
                            End If
                        Catch ex As Exception
                            MsgBox(ex.ToString)
                        End Try

                        nextPage += 1
                        e.HasMorePages = True
                        If Common.CommonAtt.PrintPlateDefectList And Common.CommonAtt.PrintPlateTopAndBottom Then
                            e.PageSettings.Landscape = False
                            TypeCount = 2
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPatchList Then
                            e.PageSettings.Landscape = False
                            TypeCount = 3
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPlateTop Then
                            e.PageSettings.Landscape = True
                            TypeCount = 4
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPlateBottom Then
                            e.PageSettings.Landscape = True
                            TypeCount = 5
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPlates Then
                            e.PageSettings.Landscape = True
                            If Common.CommonAtt.PrintPlateTopAndBottom Then TypeCount = 0
                            If Common.CommonAtt.PrintPlateTop Then 'there is top print 
                                e.PageSettings.Landscape = True
                                TypeCount = 4
                            End If
                            If Common.CommonAtt.PrintPlateBottom Then 'there is top print 
                                e.PageSettings.Landscape = True
                                TypeCount = 5
                            End If
                        End If
                    Case 2 'Print pellete defect list
                        Try
                            ' PrintPlateDefectList returning True means the list continues. The
                            ' call returns with TypeCount unchanged, so the next page carries on
                            ' the same list; nextPage advances only once the list is done. An
                            ' exception is reported and treated as a finished list.
                            If Common.CommonAtt.PrintPlateDefectList Then
                                Try
                                    If PrintPlateDefectList(e, RowCount, PlateCount) Then
                                        e.HasMorePages = True
                                        Exit Sub
                                    End If
                                Catch ex As Exception
                                    MsgBox(ex.ToString)
                                End Try

                                nextPage += 1
                            End If
                        Catch ex As Exception

                        End Try
                        e.HasMorePages = True
                        If Common.CommonAtt.PrintPatchList Then
                            e.PageSettings.Landscape = False
                            TypeCount = 3
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPlateTop Then
                            e.PageSettings.Landscape = True
                            TypeCount = 4
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPlateBottom Then
                            e.PageSettings.Landscape = True
                            TypeCount = 5
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPlates Then
                            e.PageSettings.Landscape = True
                            If Common.CommonAtt.PrintPlateTopAndBottom Then TypeCount = 0
                            If Common.CommonAtt.PrintPlateTop Then 'there is top print 
                                e.PageSettings.Landscape = True
                                TypeCount = 4
                            End If
                            If Common.CommonAtt.PrintPlateBottom Then 'there is top print 
                                e.PageSettings.Landscape = True
                                TypeCount = 5
                            End If
                        End If
                    Case 3 'Print Patch list
                        Try
                            ' The patch list relies on PlateListMorePages from
                            ' PrintPatchPlateInfo; while it is True, the same TypeCount repeats.
                            ' In counting mode the call is skipped, so the flag keeps the value it
                            ' already had.
                            If Common.CommonAtt.PrintPatchList Then
                                If Not CountPagesOnly Then
                                    PrintPatchPlateInfo(e, e.Graphics)
                                End If
                                If PlateListMorePages Then
                                    e.HasMorePages = True
                                    Exit Sub
                                Else
                                    e.HasMorePages = False
                                    nextPage += 1
                                    e.HasMorePages = True
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                        If Common.CommonAtt.PrintPlateTop Then
                            e.PageSettings.Landscape = True
                            TypeCount = 4
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPlateBottom Then
                            e.PageSettings.Landscape = True
                            TypeCount = 5
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPlates Then
                            e.PageSettings.Landscape = True
                            If Common.CommonAtt.PrintPlateTopAndBottom Then TypeCount = 0
                            If Common.CommonAtt.PrintPlateTop Then 'there is top print 
                                e.PageSettings.Landscape = True
                                TypeCount = 4
                            End If
                            If Common.CommonAtt.PrintPlateBottom Then 'there is top print 
                                e.PageSettings.Landscape = True
                                TypeCount = 5
                            End If
                        End If
                    Case 4 'Print only top of plate
                        Try
                            If Common.CommonAtt.PrintPlates Then
                                Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Top
                                If Not CountPagesOnly Then
                                    PrintPlate(e, RowCount, PlateCount)
                                End If
                            End If
                        Catch ex As Exception
                            MsgBox(ex.ToString)
                        End Try
                        nextPage += 1
                        e.HasMorePages = True
                        ' The top page is followed by its defect list, sub-step 41, when
                        ' PrintPlateDefectList is set, otherwise by the bottom page, 5.
                        If Common.CommonAtt.PrintPlateTop And Common.CommonAtt.PrintPlateDefectList Then
                            e.PageSettings.Landscape = False
                            TypeCount = 41
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPlateBottom Then
                            e.PageSettings.Landscape = True
                            TypeCount = 5
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPlates Then
                            e.PageSettings.Landscape = True
                            If Common.CommonAtt.PrintPlateTopAndBottom Then TypeCount = 0
                            If Common.CommonAtt.PrintPlateBottom Then 'there is top print 
                                e.PageSettings.Landscape = True
                                TypeCount = 5
                            End If
                            If Common.CommonAtt.PrintPlateBottom And Common.CommonAtt.PrintPlateDefectList Then
                                e.PageSettings.Landscape = False
                                TypeCount = 51
                            End If
                        End If
                    ' 41 is a sub-step of the top page. The top defect list is continued across
                    ' pages while PrintPlateDefectList returns True, with CurrentSurface_3D set to
                    ' Top for it.
                    Case 41 'the subcounter
                        Try
                            Try
                                Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Top
                                If PrintPlateDefectList(e, RowCount, PlateCount) Then
                                    e.HasMorePages = True
                                    Exit Sub
                                End If
                            Catch ex As Exception
                                MsgBox(ex.ToString)
                            End Try

                            nextPage += 1
                        Catch ex As Exception

                        End Try
                        e.HasMorePages = True
                        ' Once the top defect list is done, the bottom page follows if enabled.
                        ' Otherwise the plate is finished.
                        If Common.CommonAtt.PrintPlateBottom Then
                            e.PageSettings.Landscape = True
                            TypeCount = 5
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPlateBottom And Common.CommonAtt.PrintPlateDefectList Then
                            e.PageSettings.Landscape = False
                            TypeCount = 51
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPlates Then
                            e.PageSettings.Landscape = True
                            If Common.CommonAtt.PrintPlateTopAndBottom Then TypeCount = 0
                            If Common.CommonAtt.PrintPlateTop Then 'there is top print 
                                e.PageSettings.Landscape = True
                                TypeCount = 4
                            End If
                            If Common.CommonAtt.PrintPlateBottom Then 'there is top print 
                                e.PageSettings.Landscape = True
                                TypeCount = 5
                            End If
                        End If
                    Case 5 'Print only bottom of plate
                        Try
                            If Common.CommonAtt.PrintPlates Then
                                Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Bottom
                                If Not CountPagesOnly Then
                                    PrintPlate(e, RowCount, PlateCount)
                                End If
                            End If
                        Catch ex As Exception
                            MsgBox(ex.ToString)
                        End Try
                        nextPage += 1
                        e.HasMorePages = True
                        If Common.CommonAtt.PrintPlateBottom And Common.CommonAtt.PrintPlateDefectList Then
                            e.PageSettings.Landscape = False
                            TypeCount = 51
                            Exit Sub
                        ElseIf Common.CommonAtt.PrintPlates Then
                            e.PageSettings.Landscape = True
                            If Common.CommonAtt.PrintPlateTopAndBottom Then
                                TypeCount = 0
                            ElseIf Common.CommonAtt.PrintPlateTop Then
                                e.PageSettings.Landscape = True
                                TypeCount = 4
                            End If
                        End If
                    ' 51 is a sub-step of the bottom page, and the last type in the cycle. When
                    ' its list is done, the plate is finished and control falls out of the Select.
                    Case 51 'the subcounter
                        Try
                            Try
                                Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Bottom
                                If PrintPlateDefectList(e, RowCount, PlateCount) Then
                                    e.HasMorePages = True
                                    Exit Sub
                                End If
                            Catch ex As Exception
                                MsgBox(ex.ToString)
                            End Try

                            nextPage += 1
                        Catch ex As Exception

                        End Try
                        e.HasMorePages = True
                End Select
                ' The plate is finished, so TypeCount returns to the first page type for the next
                ' plate. Under PrintPlates the later assignments override the earlier ones, giving
                ' the priority combined (0), then top (4), then bottom (5). For example, with top
                ' and bottom set but not combined, TypeCount becomes 4.
                If Common.CommonAtt.PrintPlates Then
                    If Common.CommonAtt.PrintPlateBottom Then
                        e.PageSettings.Landscape = True
                        TypeCount = 5
                    End If
                    If Common.CommonAtt.PrintPlateTop Then
                        e.PageSettings.Landscape = True
                        TypeCount = 4
                    End If
                    If Common.CommonAtt.PrintPlateTopAndBottom Then
                        e.PageSettings.Landscape = True
                        TypeCount = 0
                    End If
                Else
                    ' Without PrintPlates, vacuum (1) comes first. Otherwise the defect list (2)
                    ' is refined by the nested tests: patch list together with combined gives 3,
                    ' then top 4, bottom 5, or else 0.
                    If Common.CommonAtt.PrintVacPlate Then
                        TypeCount = 1
                    ElseIf Common.CommonAtt.PrintPlateDefectList Then
                        e.PageSettings.Landscape = False
                        TypeCount = 2
                        If Common.CommonAtt.PrintPatchList And Common.CommonAtt.PrintPlateTopAndBottom Then
                            TypeCount = 3
                        ElseIf Common.CommonAtt.PrintPlateTop Then
                            e.PageSettings.Landscape = True
                            TypeCount = 4
                        ElseIf Common.CommonAtt.PrintPlateBottom Then
                            e.PageSettings.Landscape = True
                            TypeCount = 5
                        Else
                            TypeCount = 0
                        End If
                    End If
                End If
                ' Moves to the next plate, wrapping rows as in the skip loop. Running past the
                ' last row ends the job with HasMorePages False.
                If PlateCount >= TankData.Tank.Row(RowCount - 1).Plates.Length Then
                    PlateCount = LoPlate
                    RowCount += 1
                Else
                    PlateCount += 1
                End If
                If RowCount > TankData.Tank.Row.Length Then
                    e.HasMorePages = False
                    Exit Sub
                Else
                    e.HasMorePages = True
                End If
                ' The advance above leaves PlateCount no larger than the row length unless LoPlate
                ' exceeds it, so this return, with the next plate printed on the next call, is the
                ' usual path.
                If PlateCount <= TankData.Tank.Row(RowCount - 1).Plates.Length Then
                    Exit Sub
                ElseIf RowCount >= TankData.Tank.Row.Length Then
                    e.HasMorePages = False
                    FF.FillControl(Picturebox1, True, False, False)
                    GC.Collect()
                    PlateCount = 0
                    RowCount = 0
                Else
                    e.HasMorePages = True
                    Exit Sub
                End If

                ' With Ignore_Threshold set, this steps one more plate and raises
                ' PrintPlateDataFlag. Past the last row it ends at L4.
                If Common.CommonAtt.Ignore_Threshold Then
                    PlateCount += 1
                    PrintPlateDataFlag = True

                    If PlateCount <= TankData.Tank.Row(RowCount - 1).Plates.Length Then
                        Exit Sub
                    Else
                        RowCount += 1
                        PlateCount = LoPlate
                        If RowCount >= TankData.Tank.Row.Length + 1 Then
                            GoTo L4
                        End If
                    End If
                    Exit Sub
                End If
                GoTo L4
            Catch ex As Exception
                ' Any exception while printing all plates ends the job at L4.
                GoTo L4
            End Try
        End If
        Try
            ' Selected plates: SP holds Row and Plate pairs, and IndxedPlateCountPrint points at
            ' the current one, whose coordinates are in PrintSelectedRow and PrintSelectedPlate.
            ' An empty SP ends the job at once.
            If Common.CommonAtt.SP.Length = 0 Then 'Skip
                nextPage = 0
                e.HasMorePages = False
                FF.FillControl(Picturebox1, True, False, False)
                NotFirstPage = True 'locks change
                e.PageSettings.Landscape = False
                GC.Collect()
                Exit Sub
            End If
            ' Same TypeCount cycle as for all plates, drawn for the selected plate. An exception
            ' while drawing does not stop the cycle.
            Select Case TypeCount
                Case 0
                    Try
                        If Common.CommonAtt.PrintPlates Then
                            Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Both
                            If Not CountPagesOnly Then
                                PrintPlate(e, PrintSelectedRow, PrintSelectedPlate)
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                    ' Unlike the all-plates branch, when no further page type matches here, the
                    ' case falls out of the Select with TypeCount unchanged, and it is reset
                    ' below.
                    nextPage += 1
                    e.HasMorePages = True
                    If Common.CommonAtt.PrintVacPlate Then
                        TypeCount = 1
                        Exit Sub
                    ElseIf Common.CommonAtt.PrintPlateDefectList And Common.CommonAtt.PrintPlateTopAndBottom Then
                        e.PageSettings.Landscape = False
                        TypeCount = 2
                        Exit Sub
                    ElseIf Common.CommonAtt.PrintPatchList Then
                        e.PageSettings.Landscape = False
                        TypeCount = 3
                        Exit Sub
                    ElseIf Common.CommonAtt.PrintPlateTop Then
                        e.PageSettings.Landscape = True
                        TypeCount = 4
                        Exit Sub
                    ElseIf Common.CommonAtt.PrintPlateBottom Then
                        e.PageSettings.Landscape = True
                        TypeCount = 5
                        Exit Sub
                    End If

                Case 1
                    Try
                        If Common.CommonAtt.PrintVacPlate Then
                            If Not CountPagesOnly Then
                                PrintVacPlate(e, PrintSelectedRow, PrintSelectedPlate)
                                ' This branch also draws the page border after the vacuum plate.
                                PrintBorder(e, True)
                            End If

                        End If

                    Catch ex As Exception
                        Dim temp As String = ex.ToString
                    End Try
                    nextPage += 1
                    e.HasMorePages = True
                    If Common.CommonAtt.PrintPlateDefectList And Common.CommonAtt.PrintPlateTopAndBottom Then
                        e.PageSettings.Landscape = False
                        TypeCount = 2
                        Exit Sub
                    ElseIf Common.CommonAtt.PrintPatchList Then
                        e.PageSettings.Landscape = False
                        TypeCount = 3
                        Exit Sub
                    ElseIf Common.CommonAtt.PrintPlateTop Then
                        e.PageSettings.Landscape = True
                        TypeCount = 4
                        Exit Sub
                    ElseIf Common.CommonAtt.PrintPlateBottom Then
                        e.PageSettings.Landscape = True
                        TypeCount = 5
                        Exit Sub
                    End If
                    ' Reached only when no further page type matched. TypeCount is reset here, and
                    ' again after the Select.
                    If Common.CommonAtt.PrintPlateTopAndBottom Then
                        TypeCount = 0
                    End If
                    If Common.CommonAtt.PrintPlateTop Then 'there is top print 
                        e.PageSettings.Landscape = True
                        TypeCount = 4
                    End If
                    If Common.CommonAtt.PrintPlateBottom Then 'there is top print 
                        e.PageSettings.Landscape = True
                        TypeCount = 5
                    End If
                Case 2
                    Try
                        If Common.CommonAtt.PrintPlateDefectList Then
                            If PrintPlateDefectList(e, PrintSelectedRow, PrintSelectedPlate) Then
                                e.HasMorePages = True

                                Exit Sub
                            End If

                        End If

                    Catch ex As Exception
                        e.PageSettings.Landscape = False
                    End Try
                    nextPage += 1
                    e.HasMorePages = True

                    If Common.CommonAtt.PrintPatchList Then
                        e.PageSettings.Landscape = False
                        TypeCount = 3
                        Exit Sub
                    ElseIf Common.CommonAtt.PrintPlateTop Then
                        e.PageSettings.Landscape = True
                        TypeCount = 4
                        Exit Sub
                    ElseIf Common.CommonAtt.PrintPlateBottom Then
                        e.PageSettings.Landscape = True
                        TypeCount = 5
                        Exit Sub
                    ElseIf Common.CommonAtt.PrintPlates Then
                        e.PageSettings.Landscape = True
                        If Common.CommonAtt.PrintPlateTopAndBottom Then TypeCount = 0
                        If Common.CommonAtt.PrintPlateTop Then 'there is top print 
                            e.PageSettings.Landscape = True
                            TypeCount = 4
                        End If
                        If Common.CommonAtt.PrintPlateBottom Then 'there is top print 
                            e.PageSettings.Landscape = True
                            TypeCount = 5
                        End If
                    End If
                Case 3
                    Try
                        If Common.CommonAtt.PrintPatchList Then
                            e.PageSettings.Landscape = False
                            ' On the first arrival at the patch list, the call only sets
                            ' FirstListRun and asks for another page, so the list starts on the
                            ' following call. L4 clears FirstListRun for the next job.
                            If Not FirstListRun Then
                                e.HasMorePages = True
                                FirstListRun = True
                                Exit Sub
                            End If
                            If Not CountPagesOnly Then
                                PrintPatchPlateInfo(e, e.Graphics)
                            End If
                            If PlateListMorePages Then
                                e.HasMorePages = True
                                Exit Sub
                            Else
                                e.HasMorePages = False
                                e.PageSettings.Landscape = False
                            End If
                        End If

                    Catch ex As Exception

                    End Try

                    If Common.CommonAtt.PrintPlateTop Then 'there is top print 
                        e.PageSettings.Landscape = True
                        TypeCount = 4
                    End If
                    If Common.CommonAtt.PrintPlateBottom Then 'there is top print 
                        e.PageSettings.Landscape = True
                        TypeCount = 5
                    End If
                    If Common.CommonAtt.PrintPlates Then
                        e.PageSettings.Landscape = True
                        If Common.CommonAtt.PrintPlateTopAndBottom Then TypeCount = 0
                    End If
                Case 4
                    Try
                        If Common.CommonAtt.PrintPlates Then
                            Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Top
                            If Not CountPagesOnly Then
                                PrintPlate(e, PrintSelectedRow, PrintSelectedPlate)
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                    nextPage += 1
                    e.HasMorePages = True
                    ' The top page is followed by its defect list (41) or the bottom page (5).
                    ' Otherwise the plate is finished and falls through to the reset.
                    If Common.CommonAtt.PrintPlateTop And Common.CommonAtt.PrintPlateDefectList Then
                        e.PageSettings.Landscape = False
                        TypeCount = 41
                        Exit Sub
                    ElseIf Common.CommonAtt.PrintPlateBottom Then
                        e.PageSettings.Landscape = True
                        TypeCount = 5
                        Exit Sub
                    ElseIf Common.CommonAtt.PrintPlates Then
                        e.PageSettings.Landscape = True
                        If Common.CommonAtt.PrintPlateTopAndBottom Then TypeCount = 0
                    End If
                Case 41
                    Try
                        Try
                            Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Top
                            If PrintPlateDefectList(e, PrintSelectedRow, PrintSelectedPlate) Then
                                e.HasMorePages = True
                                Exit Sub
                            End If
                        Catch ex As Exception
                            MsgBox(ex.ToString)
                        End Try

                        nextPage += 1
                    Catch ex As Exception

                    End Try
                    e.HasMorePages = True
                    If Common.CommonAtt.PrintPlateBottom Then
                        e.PageSettings.Landscape = True
                        TypeCount = 5
                        Exit Sub
                    ElseIf Common.CommonAtt.PrintPlates Then
                        e.PageSettings.Landscape = True
                        If Common.CommonAtt.PrintPlateTopAndBottom Then TypeCount = 0
                    End If
                Case 5
                    Try
                        If Common.CommonAtt.PrintPlates Then
                            Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Bottom
                            If Not CountPagesOnly Then
                                PrintPlate(e, PrintSelectedRow, PrintSelectedPlate)
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                    nextPage += 1
                    e.HasMorePages = True
                    If Common.CommonAtt.PrintPlateBottom And Common.CommonAtt.PrintPlateDefectList Then
                        e.PageSettings.Landscape = False
                        TypeCount = 51
                        Exit Sub
                    ElseIf Common.CommonAtt.PrintPlates Then
                        e.PageSettings.Landscape = True
                        If Common.CommonAtt.PrintPlateTopAndBottom Then
                            TypeCount = 0
                        ElseIf Common.CommonAtt.PrintPlateTop Then
                            TypeCount = 4
                        ElseIf Common.CommonAtt.PrintPlateBottom Then
                            TypeCount = 5
                        End If
                    End If
                Case 51
                    Try
                        Try
                            Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Bottom
                            If PrintPlateDefectList(e, PrintSelectedRow, PrintSelectedPlate) Then
                                e.HasMorePages = True
                                Exit Sub
                            End If
                        Catch ex As Exception
                            MsgBox(ex.ToString)
                        End Try

                        nextPage += 1
                    Catch ex As Exception

                    End Try
            End Select

            ' Resets TypeCount for the next selected plate with the same priority rules as in the
            ' all-plates branch.
            If Common.CommonAtt.PrintPlates Then
                If Common.CommonAtt.PrintPlateBottom Then
                    e.PageSettings.Landscape = True
                    TypeCount = 5
                End If
                If Common.CommonAtt.PrintPlateTop Then
                    e.PageSettings.Landscape = True
                    TypeCount = 4
                End If
                If Common.CommonAtt.PrintPlateTopAndBottom Then
                    e.PageSettings.Landscape = True
                    TypeCount = 0
                End If
            Else
                If Common.CommonAtt.PrintVacPlate Then
                    TypeCount = 1
                ElseIf Common.CommonAtt.PrintPlateDefectList And Common.CommonAtt.PrintPlateTopAndBottom Then
                    e.PageSettings.Landscape = False
                    TypeCount = 2
                    If Common.CommonAtt.PrintPatchList Then
                        TypeCount = 3
                    ElseIf Common.CommonAtt.PrintPlateTop Then
                        e.PageSettings.Landscape = True
                        TypeCount = 4
                    ElseIf Common.CommonAtt.PrintPlateBottom Then
                        e.PageSettings.Landscape = True
                        TypeCount = 5
                    Else
                        TypeCount = 0
                    End If
                End If
            End If


            ' Moves to the next selected plate. SinglePlateStruct gets the same coordinates and
            ' PrintPlateDataFlag is raised before another page is requested. When the list is used
            ' up, control leaves the Select and ends at L4. For example, with an SP of length 3,
            ' after the plate at index 2 the index becomes 3, the test fails and the job ends.
            IndxedPlateCountPrint += 1
            If IndxedPlateCountPrint < Common.CommonAtt.SP.Length Then
                PrintSelectedRow = Common.CommonAtt.SP(IndxedPlateCountPrint).Row
                PrintSelectedPlate = Common.CommonAtt.SP(IndxedPlateCountPrint).Plate
                SinglePlateStruct.PlateCoor.Row = PrintSelectedRow
                SinglePlateStruct.PlateCoor.Plate = PrintSelectedPlate
                PrintPlateDataFlag = True ' show plate information

                e.HasMorePages = True
                Exit Sub
            End If
        Catch ex As Exception
            ' Any failure in the selected-plate branch only restores portrait, then ends at L4.
            e.PageSettings.Landscape = False
        End Try
            End Select
' Common end of the job, reached by GoTo or by falling out of the Select. It sets portrait,
' nextPage 0, no more pages, the FillControl call and a collection, and clears FirstListRun.
' NotFirstPage stays True here.
L4:     e.PageSettings.Landscape = False
        nextPage = 0
        e.HasMorePages = False
        FF.FillControl(Picturebox1, True, False, False)
        NotFirstPage = True 'locks change
        e.PageSettings.Landscape = False
        GC.Collect()
        FirstListRun = False
        Catch ex As Exception
            ' Any exception not handled inside the cases is reported in a message box.
            ' HasMorePages keeps whatever value it had when the exception was thrown.
            e.PageSettings.Landscape = False
            MsgBox(ex.ToString)

        End Try

    End Sub

End Class
