Imports System.Drawing
Imports System.Reflection

''' <summary>
''' The discontinuity list on the demo tank, plate R2P1 (two blobs, the deeper one 65 %): blobs found
''' by the detector and drawn (Button68, Button69), listed (Button70) and exported for one plate (CSV,
''' JSON, Excel) and for the whole tank (Options > Discontinuity List - Export All, merged into
''' 1_All_Tank.csv, or in Excel). Excel is the stand-in, whose workbook saves comma-separated text.
''' </summary>
Public Class DefectListTests
    Implements IDisposable

    Private ReadOnly f As Form1
    Private ReadOnly Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "DefectListTests-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Forms.FormParent = New Form1
        f = Forms.FormParent
        Common.CommonAtt.LoadFlag = False
        f.Show()
        TestUi.Answering(Nothing, Sub() f.LoadTestExample())
        Common.CommonAtt.CurrRow = 2
        Common.CommonAtt.CurrPlate = 1
        f.TabControl1.SelectTab("Plate_View")
        IO.Directory.CreateDirectory(Dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Common.CommonAtt.LoadFlag = False
        f.Dispose()
        IO.Directory.Delete(Dir, True)
    End Sub

    ''' <summary>Clicks through the control's Click handlers, shown or not.</summary>
    Private Shared Sub Click(ByVal c As Object)
        c.GetType().GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Answers message boxes with OK and the save dialog with FileName.
    ''' </summary>
    Private Shared Sub Answer(ByVal w As Form, ByVal FileName As String)
        Dim Buttons = TestUi.AllControls(w).OfType(Of Button).ToList()
        If Buttons.Any(Function(b) b.Text = "Save") Then
            TestUi.AnswerFileDialog(w, FileName)
        Else
            Buttons.First(Function(b) b.Text = "OK").PerformClick()
        End If
    End Sub

    ''' <summary>The list's rows as the export writes them: plate R2P1, the grid cells, the thresholds.</summary>
    Private Function ListRows() As List(Of String)
        Return f.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) "2,1," & String.Join(",", Enumerable.Range(0, 9).Select(Function(i) r.Cells(i).Value.ToString)) & ",20,100,").ToList()
    End Function

    <Fact>
    Public Sub DrawBlobsCurrentPlateOutlinesEachBlobInRed()
        f.PictureBox3.Image = Nothing
        Click(f.Button69)
        Dim img As Bitmap = f.PictureBox3.Image
        Dim Blobs = New MilaBex.SignalProcessing.BlobDetection_Image().GetRectangles(img)
        Assert.Equal(2, Blobs.Length)
        Assert.All(Blobs, Sub(b) Assert.Equal(Color.Red.ToArgb, img.GetPixel(b.X, b.Y).ToArgb))
    End Sub

    <Fact>
    Public Sub DrawBlobsFindsTheBlobsOfEveryPlate()
        For Each r In TankData.Tank.Row
            For p = 0 To r.Plates.Length - 1
                r.Plates(p).DefectRectangles = Nothing
            Next
        Next
        Click(f.Button68)
        Assert.All(TankData.Tank.Row.SelectMany(Function(r) r.Plates), Sub(p) Assert.NotNull(p.DefectRectangles))
        Assert.Equal({65, 33}, TankData.Tank.Row(1).Plates(0).DefectRectangles.Select(Function(d) d.Max))
    End Sub

    <Fact>
    Public Sub HoverOnAnAnnularFindsOnlyTheRectangleUnderTheMouse()
        ' Annular 1 at scale 1 from the left edge, bottom at 500: the rectangles span 10-20 x 400-410 and
        ' 100-110 x 200-210.
        AnnularStruct.AnnPlate.PlateViewScale = 1 : AnnularStruct.AnnPlate.innerLeft = 0 : AnnularStruct.AnnPlate.bottom = 500
        TankData.Annular_tracks.Annular(0).StartCorner = 2
        TankData.Annular_tracks.Annular(0).DefectRectangles = {
            New DataStruct.RectangleInformation With {.Rect = New RectangleF(10, 100, 10, 10), .Max = 1},
            New DataStruct.RectangleInformation With {.Rect = New RectangleF(100, 300, 10, 10), .Max = 2}}
        Dim Hover = Function(x As Integer, y As Integer) New DefectRectangles().MouseOverBlob(New MouseEventArgs(MouseButtons.None, 0, x, y, 0), SinglePlateStruct.PlateCoor, 0).Max
        ' Each is found under the mouse; at 115, 605, where the first one moved on by the second's offset
        ' would lie, nothing is.
        Assert.Equal({1, 2, 0}, {Hover(15, 405), Hover(105, 205), Hover(115, 605)})
    End Sub

    <Fact>
    Public Sub ListDiscontinuitiesShowsThePlatesBlobs()
        Assert.Empty(TestUi.Answering(Nothing, Sub() Click(f.Button70)))
        Assert.True(f.Panel_DefectList.Visible)
        Assert.Equal({"Defect ID", "X", "Y", "PlateRef", "Length", "Width", "Area", "Top/Bottom", "Max", "Image"}, f.DataGridView1.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.Name))
        Assert.Equal({"1", "2"}, f.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value.ToString))
        Assert.Equal({"65", "33"}, f.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(8).Value.ToString))
        Assert.All(f.DataGridView1.Rows.Cast(Of DataGridViewRow), Sub(r) Assert.IsType(Of Bitmap)(r.Cells(9).Value))
    End Sub

    <Fact>
    Public Sub ExportOnePlateWritesTheListAsCsvAndJson()
        TestUi.Answering(Nothing, Sub() Click(f.Button70))
        Dim Csv = IO.Path.Combine(Dir, "r2p1.csv"), Json = IO.Path.Combine(Dir, "r2p1.json")
        TestUi.Answering(Sub(w) Answer(w, Csv), Sub() Click(f.Button_Export_List))
        TestUi.Answering(Sub(w) Answer(w, Json), Sub() Click(f.Button_Export_JSON))

        Dim Lines = IO.File.ReadAllLines(Csv)
        Assert.StartsWith("Row,Plate,ID,", Lines(0))
        Assert.Equal(ListRows(), Lines.Skip(1))
        Dim Items = Newtonsoft.Json.Linq.JArray.Parse(IO.File.ReadAllText(Json))
        Assert.Equal(ListRows(), Items.Select(Function(o) String.Join(",", CType(o, Newtonsoft.Json.Linq.JObject).Properties().Select(Function(p) p.Value.ToString)) & ","))
    End Sub

    <Fact>
    Public Sub ExportOnePlateWritesTheListToExcel()
        TestUi.Answering(Nothing, Sub() Click(f.Button70))
        Dim Xlsx = IO.Path.Combine(Dir, "r2p1.xlsx")
        TestUi.Answering(Sub(w) Answer(w, Xlsx), Sub() Click(f.Button_Export_Excel))
        Assert.Equal(ListRows(), IO.File.ReadAllLines(Xlsx).Skip(1).Select(Function(l) l & ","))
    End Sub

    ''' <summary>
    ''' Options > Discontinuity List - Export All into Folder in the dialog's Format (0 CSV, 1 Excel), of every
    ''' plate and annular or, with PlatesOnly, of the plates; returns the exception that escaped its OK, if any
    ''' (the dialog is then closed).
    ''' </summary>
    Private Function ExportAll(ByVal Folder As String, ByVal Format As Integer, Optional ByVal SingleCsv As Boolean = False, Optional ByVal PlatesOnly As Boolean = False) As Exception
        Dim Escaped As Exception = Nothing
        TestUi.Answering(Sub(w)
                             Dim Dialog = TryCast(w, DefectListExport)
                             If Dialog Is Nothing Then Answer(w, Folder) : Return
                             Dialog.ComboBox_DataFormat.SelectedIndex = Format
                             If SingleCsv Then Dialog.CheckBox_ExportAllDefectsToSingleCSVFile.Checked = True
                             If PlatesOnly Then Dialog.RadioButton1.Checked = True
                             Dialog.BeginInvoke(New Action(Sub()
                                                               Try
                                                                   Dialog.Button_OK.PerformClick()
                                                               Catch ex As Exception
                                                                   Escaped = ex
                                                                   Dialog.Close()
                                                               End Try
                                                           End Sub))
                         End Sub, Sub() Click(f.DiscontinuityListExportAllToolStripMenuItem))
        Return Escaped
    End Function

    <Fact>
    Public Sub ExportAllWritesAFilePerPlateAndMergesThem()
        Dim Folder = IO.Path.Combine(Dir, "all")
        ExportAll(Folder, 0, SingleCsv:=True)

        Dim PlateFiles = {"R1P1", "R1P2", "R2P1", "R2P2", "R2P3", "R3P1", "R3P2"}.Select(Function(n) IO.Path.Combine(Folder, n & ".csv")).ToList()
        Assert.All(PlateFiles, Sub(p) Assert.True(IO.File.Exists(p), p))
        f.ShowList(True)
        Assert.Equal(ListRows(), IO.File.ReadAllLines(PlateFiles(2)).Skip(1))
        Dim Merged = IO.File.ReadAllLines(IO.Path.Combine(Folder, "1_All_Tank.csv")).Skip(1).OrderBy(Function(l) l)
        Dim Parts = IO.Directory.GetFiles(Folder, "*.csv").Where(Function(p) IO.Path.GetFileName(p) <> "1_All_Tank.csv")
        Assert.Equal(Parts.SelectMany(Function(p) IO.File.ReadAllLines(p).Skip(1)).OrderBy(Function(l) l), Merged)
    End Sub

    <Fact>
    Public Sub ExportAllPlatesKeepsAFileForEachPlateThatSharesACustomName()
        ' Every plate named "Floor": each still gets its file, Floor.csv, Floor1.csv and on.
        TankData.Tank.RowPlateCUSTOMText = True
        For r = 0 To TankData.Tank.Row.Length - 1
            For p = 0 To TankData.Tank.Row(r).Plates.Length - 1
                TankData.Tank.Row(r).Plates(p).CustomNumbering = "Floor"
            Next
        Next
        Dim Folder = IO.Path.Combine(Dir, "plates")
        ExportAll(Folder, 0, PlatesOnly:=True)
        Assert.Equal(7, IO.Directory.GetFiles(Folder, "*.csv").Length)
    End Sub

    <Fact>
    Public Sub ExportAllInExcelWritesAFilePerPlate()
        Dim Folder = IO.Path.Combine(Dir, "all")
        Assert.Null(ExportAll(Folder, 1))
        Assert.Equal(7 + 8, IO.Directory.GetFiles(Folder, "*.xlsx").Length) ' the plates and the annulars
        f.ShowList(True)
        Assert.Equal(ListRows(), IO.File.ReadAllLines(IO.Path.Combine(Folder, "R2P1.xlsx")).Skip(1).Select(Function(l) l & ","))
    End Sub
End Class
