Imports System.Drawing.Printing
Imports System.Reflection
Imports System.Text.RegularExpressions

''' <summary>
''' Printing the demo tank: Print Report (options dialog, preview, print) and Print Current Plate
''' (preview, then its Print button), on the default printer: CUPS-PDF's "PDF", which writes each
''' job as a PDF in ~/PDF (.ci/run sets it up).
''' </summary>
Public Class PrintingTests
    Private Shared Function DemoTank() As Form1
        Forms.FormParent = New Form1
        Forms.FormParent.Show()
        Common.CommonAtt.LoadFlag = False
        TestUi.Answering(Nothing, Sub() Forms.FormParent.LoadTestExample())
        Return Forms.FormParent
    End Function

    ''' <summary>
    ''' Waits for the PDF printer to finish a PDF written after since, and returns its page count.
    ''' </summary>
    Private Shared Function PrintedPages(since As DateTime) As Integer
        ' CUPS-PDF writes into the printing user's home as /etc/passwd has it, whatever HOME says.
        Dim home = File.ReadLines("/etc/passwd").Select(Function(l) l.Split(":"c)).First(Function(u) u(0) = Environment.UserName)(5)
        Dim folder = Path.Combine(home, "PDF")
        For i = 1 To 150
            Threading.Thread.Sleep(200)
            If Not Directory.Exists(folder) Then Continue For
            For Each pdf In New DirectoryInfo(folder).GetFiles("*.pdf").Where(Function(x) x.LastWriteTimeUtc >= since)
                Dim content = File.ReadAllText(pdf.FullName, System.Text.Encoding.ASCII)
                If content.TrimEnd().EndsWith("%%EOF") Then Return Regex.Matches(content, "/Type\s*/Page[^s]").Count
            Next
        Next
        Return 0
    End Function

    <Fact>
    Public Sub PrintReportPreviewsAndPrintsTheTankMapAndEachPlateInTheThresholds()
        Dim f = DemoTank()
        Common.CommonAtt.ZoomFactor = 1.3 ' the view's zoom, which each print gives back
        Dim lo = Common.CommonAtt.MinLossThreshold, hi = Common.CommonAtt.MaxLossThreshold
        ' The tank map, then one page per plate with a defect inside the loss thresholds.
        Dim expected = 1 + TankData.Tank.Row.SelectMany(Function(r) r.Plates).Count(
            Function(p) p.Track IsNot Nothing AndAlso p.Track.Any(
                Function(t) t.DefectArr IsNot Nothing AndAlso t.DefectArr.Any(Function(d) d.Loss >= lo AndAlso d.Loss <= hi)))
        Dim previewed As PrintDocument = Nothing
        Dim since = DateTime.UtcNow
        TestUi.Answering(
            Sub(w)
                If TypeOf w Is ReportGenerator Then
                    Dim rg = DirectCast(w, ReportGenerator)
                    rg.CheckBox9.Checked = True ' Complete tank
                    rg.CheckBox1.Checked = True ' Plates
                    ' Preview, then Print, once this answer has returned.
                    rg.BeginInvoke(New Action(Sub()
                                                  rg.Button40.PerformClick()
                                                  rg.Button37.PerformClick()
                                                  rg.Close()
                                              End Sub))
                ElseIf TypeOf w Is PrintPreviewDialog Then
                    previewed = DirectCast(w, PrintPreviewDialog).Document
                    w.Close()
                ElseIf w.Text = "Print" Then
                    w.AcceptButton.PerformClick() ' the print dialog, on the default printer
                Else
                    w.Close() ' a window another test left open
                End If
            End Sub, Sub() f.PrintReportToolStripMenuItem.PerformClick())
        ' The previewed document's pages, rendered once more without a printer.
        Dim pages As New PreviewPrintController
        previewed.PrintController = pages
        previewed.Print()
        Assert.Equal(expected, pages.GetPreviewPageInfo().Length)
        Assert.Equal(expected, PrintedPages(since))
        Assert.Equal(1.3, Common.CommonAtt.ZoomFactor)
    End Sub

    <Fact>
    Public Sub PlateListEndsWhenTheAnnularTotalGoesOnANewPage()
        Dim f = DemoTank()
        ' With 46 annular plates the last annular row lands within five rows of the page bottom,
        ' so the total line goes on a page of its own.
        TankData.Tank.Annular.NoOfPlates = 46
        ReDim Preserve TankData.Annular_tracks.Annular(45)
        Dim previewed As PrintDocument = Nothing
        TestUi.Answering(
            Sub(w)
                If TypeOf w Is ReportGenerator Then
                    Dim rg = DirectCast(w, ReportGenerator)
                    rg.CheckBox21.Checked = True ' Plate list
                    rg.BeginInvoke(New Action(Sub()
                                                  rg.Button40.PerformClick()
                                                  rg.Close()
                                              End Sub))
                ElseIf TypeOf w Is PrintPreviewDialog Then
                    previewed = DirectCast(w, PrintPreviewDialog).Document
                    w.Close()
                Else
                    w.Close() ' the logo question, or a window another test left open
                End If
            End Sub, Sub() f.PrintReportToolStripMenuItem.PerformClick())
        ' The previewed document's pages, rendered once more without a printer, and cut at 20: a
        ' list that starts over on each page never ends.
        Dim printed = 0
        AddHandler previewed.PrintPage, Sub(s, e)
                                            printed += 1
                                            If printed = 20 Then e.HasMorePages = False
                                        End Sub
        previewed.PrintController = New PreviewPrintController
        previewed.Print()
        Common.CommonAtt.PrintPlateList = False ' unticked, as the next Print Report dialog shows it
        Assert.True(printed < 20)
    End Sub

    <Fact>
    Public Sub PrintCurrentPlatePrintsOnePageFromThePreviewsPrintButton()
        Dim f = DemoTank()
        Dim tabs = f.TabControl1.Handle ' tab changes are raised once the tab control has its window
        ' Plate View, on the tank's first plate (moving over the Tank View's plates changes the current one).
        Common.CommonAtt.CurrRow = 1 : Common.CommonAtt.CurrPlate = 1
        f.TabControl1.SelectedIndex = 1
        Assert.True(f.PrintCurrentPlateToolStripMenuItem.Enabled)
        Dim since = DateTime.UtcNow
        TestUi.Answering(
            Sub(w)
                If Not TypeOf w Is PrintPreviewDialog Then w.Close() : Return ' a window another test left open
                Dim bar = w.Controls.OfType(Of ToolBar)().First()
                Dim print = bar.Buttons.Cast(Of ToolBarButton)().First(Function(b) b.ToolTipText = "Print")
                GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(bar, {New ToolBarButtonClickEventArgs(print)})
            End Sub, Sub() f.PrintCurrentPlateToolStripMenuItem.PerformClick())
        Assert.Equal(1, PrintedPages(since))
        ' A plate with a single track prints that track's discontinuities.
        Dim r = Common.CommonAtt.CurrRow - 1, p = Common.CommonAtt.CurrPlate - 1
        TankData.Tank.Row(r).Plates(p).Track = {TankData.Tank.Row(r).Plates(p).Track.First(
            Function(t) t.DefectArr IsNot Nothing AndAlso t.DefectArr.Any(Function(d) d.Loss >= 20 AndAlso d.Loss < 30))}
        Dim withDiscontinuities = Less30Pixels(f)
        TankData.Tank.Row(r).Plates(p).Track(0).DefectArr = {}
        Assert.True(withDiscontinuities > Less30Pixels(f))
    End Sub

    ''' <summary>
    ''' Print Current Plate's page, rendered from its preview without a printer: the count of its
    ''' pixels in the 20-30 % colour.
    ''' </summary>
    Private Shared Function Less30Pixels(f As Form1) As Integer
        Dim doc As PrintDocument = Nothing
        TestUi.Answering(Sub(w)
                             If TypeOf w Is PrintPreviewDialog Then doc = DirectCast(w, PrintPreviewDialog).Document
                             w.Close()
                         End Sub, Sub() f.PrintCurrentPlateToolStripMenuItem.PerformClick())
        Dim pages As New PreviewPrintController
        doc.PrintController = pages
        doc.Print()
        Return ViewEditTests.BandPixels(pages.GetPreviewPageInfo()(0).Image)
    End Function
End Class
