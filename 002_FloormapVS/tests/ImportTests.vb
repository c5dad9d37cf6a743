' Writes scanner files in the layouts the import readers take (VS .ivs and .fm2 files, .pla and
' .not files, and 3D XML inspections) into fresh temporary folders, then runs each import from its
' File menu item on a shown Form1 with FULL_VERSION on. Converted3D is built once for the test
' class: it writes one 3D inspection and has the library's TankFileHelper convert it into an
' export folder, from which Export3D copies the chosen plates into TEMP_EXPORT for the 3D import.
' Run answers every window an import opens through TestUi.Answering and keeps the import log's
' text, and each test then checks the result in TankData, GraphicsData or the form. Dispose clears
' the shared flags, restores the current folder and deletes the folders a test made.
Imports System.Linq
Imports System.Xml.Serialization
Imports FM3 = MilaBex.FileFormats.FMTank

''' <summary>
''' Scanner output as the import readers take it. Plates are 2000 x 1000 (3D: 1000 x 600); a loss
''' lies on track 2 (3D: track 1) from 400 to 440 mm.
''' </summary>
Friend Module ImportFiles
    Function NewFolder() As String
        ' The "N" format gives the Guid as 32 hex digits without hyphens, so each call names a new
        ' folder; the callers delete it afterwards.
        Dim folder = Path.Combine(Path.GetTempPath(), "FmImport-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' The .ivs tank header of a Floormap VS inspection, read by line after "=".
    ''' </summary>
    Sub WriteVsHeader(folder As String, tankId As String)
        ' Only TankID varies between calls, so the tests can check it arrives in
        ' TankData.Tank.TankID.
        File.WriteAllLines(Path.Combine(folder, "tank.ivs"), {"[INSPECTIONS]", "Company=Acme", "Client=Oilco", "Location=Dock 4",
            "TankID=" & tankId, "Date=2024-05-01", "EquipmentSerial=VS-7", "Operator=J Smith", "NumberOfAnnulars=0",
            "AnnularWidth=700", "Diameter=9000"})
    End Sub

    ''' <summary>
    ''' r&lt;row&gt;p&lt;plate&gt;.fm2: the plate header by line, then four tracks read every 10 mm
    ''' (distance, two spare columns, 16 channels).
    ''' </summary>
    Sub WriteVsPlate(folder As String, row As Integer, plate As Integer, loss As Integer, Optional firstWord As String = "Row")
        ' The plate header is 14 lines long, a count the annular test relies on when it skips it;
        ' firstWord lets a test spoil the first line (for example "Rows:1") so that plate is
        ' rejected.
        Dim lines As New List(Of String) From {firstWord & ":" & row, "Plate:" & plate, "Length:2000", "Width:1000", "TrackWidth:300",
            "WidthOffset:0", "DatumX:0", "DatumY:0", "Orientation:True", "ScanMode:2", "Datum:1", "Tracks:4", "Transverse:0", "Surface:Both"}
        For t = 1 To 4
            lines.AddRange({"Current Track : " & t, "X1 : 0", "Y1 : " & (t - 1) * 250, "X2 : 2000", "Y2 : " & (t - 1) * 250,
                "Surface : Both", "Readings : 201", "Sensors : 16", "StartDistance : 0", "EndDistance : 2000", "ScanWidth : 250",
                "TrackWidth : 300", "Direction : Forward", "Transverse: False", "FromDatum: True", "DataWidth: W:250:O:25"})
            ' 0 to 2000 in 10 mm steps gives 201 readings, matching the "Readings : 201" line of
            ' the header.
            For d = 0 To 2000 Step 10
                ' Only track 2 carries the loss, at 400, 410, 420, 430 and 440 mm, which makes
                ' five readings.
                Dim hit = t = 2 AndAlso d >= 400 AndAlso d <= 440
                ' Channels 6 to 8 of a hit reading get the loss as three digits (45 gives "045");
                ' every other channel reads "000". A line is the distance, two zero columns, then
                ' 16 values.
                lines.Add(d & " 0 0 " & String.Join(" ", Enumerable.Range(1, 16).Select(Function(c) If(hit AndAlso c >= 6 AndAlso c <= 8, loss.ToString("000"), "000"))))
            Next
            lines.AddRange({"End Track : " & t, "************ TrackData ************"})
        Next
        ' The name comes from the row and plate numbers, so row 1, plate 2 is written as r1p2.fm2.
        File.WriteAllLines(Path.Combine(folder, "r" & row & "p" & plate & ".fm2"), lines)
    End Sub

    ''' <summary>
    ''' r&lt;row&gt;p&lt;plate&gt;.pla, tab separated: the Floormap 2000 header by line, track lengths,
    ''' then per track its readings (number, channel, distance, loss) up to Track_End.
    ''' </summary>
    Sub WritePla(folder As String, row As Integer, plate As Integer, loss As Integer)
        Dim lines As New List(Of String) From {"row" & vbTab & row & vbTab & "plate" & vbTab & plate, "company" & vbTab & "Acme",
            "client" & vbTab & "Oilco", "tank id" & vbTab & "T-2000", "location" & vbTab & "Dock 4", "operator" & vbTab & "J Smith",
            "plate orientation" & vbTab & "H", "plate reference" & vbTab & "TL", "scan mode" & vbTab & "Raster",
            "plate length" & vbTab & "2000", "plate width" & vbTab & "1000", "date" & vbTab & "2024-05-01",
            "equipment" & vbTab & "FM2000", "tracks" & vbTab & "3", "maxtracks" & vbTab & "3", "Track" & vbTab & "Length"}
        ' One length line per track, 2000 mm each, for the three tracks declared in the header.
        lines.AddRange({"1", "2", "3"}.Select(Function(t) t & vbTab & "2000"))
        For t = 1 To 3
            ' Every track has one reading on channel 3 at 100 mm with a loss of 5; track 2 adds a
            ' second reading on channel 6 at 400 mm, so the chosen loss is that track's second
            ' defect.
            lines.AddRange({"Track:" & vbTab & t, "reading" & vbTab & "channel" & vbTab & "distance" & vbTab & "loss", "1" & vbTab & "3" & vbTab & "100" & vbTab & "5"})
            If t = 2 Then lines.Add("2" & vbTab & "6" & vbTab & "400" & vbTab & loss)
            lines.Add("Track_End")
        Next
        File.WriteAllLines(Path.Combine(folder, "r" & row & "p" & plate & ".pla"), lines)
    End Sub

    ''' <summary>
    ''' A Floormap 3D inspection as XML, Inspections\&lt;name&gt;\&lt;name&gt;.fm3insp with its plate files:
    ''' r1p1 and r2p1 clean, r1p2 with a top loss of 40, r2p2 with a bottom loss of 70; annular A1 with both,
    ''' its reference left as it is.
    ''' </summary>
    Function Write3DInspection(root As String) As String
        ' The folder name is also used as the inspection file's name.
        Const name = "2024-05-01-Acme-T3D"
        Dim folder = Path.Combine(root, "Inspections", name)
        Directory.CreateDirectory(folder)
        Save(New FM3.Tank With {.Company = "Acme", .Client = "Oilco", .Location = "Dock 4", .TankId = "T-3D", .InspectionDate = New Date(2024, 5, 1),
            .EquipmentSerial = "FM3-1", .Operator = "J Smith", .AnnularWidth = 700, .Diameter = 9000}, Path.Combine(folder, name & ".fm3insp"))
        ' Tuples of (row, plate, top loss, bottom loss); row 0 stands for the annular plate A1,
        ' which has both losses.
        For Each p In {(1, 1, 0, 0), (1, 2, 40, 0), (2, 1, 0, 0), (2, 2, 0, 70), (0, 1, 40, 70)}
            Dim plate As FM3.Plate = If(p.Item1 = 0, New FM3.AnnularPlate With {.Number = 1, .Length = 1000, .Width = 600, .Radius = 4500, .Height = 600},
                New FM3.RectangularPlate With {.Row = p.Item1, .Number = p.Item2, .Length = 1000, .Width = 600})
            For t = 1 To 2
                Dim floats As New List(Of Single)
                ' Each track has 101 samples, from 0 to 1000 mm in 10 mm steps.
                For d = 0 To 1000 Step 10
                    Dim hit = t = 1 AndAlso d >= 400 AndAlso d <= 440
                    floats.Add(d)
                    ' A sample is its distance followed by 128 values; indexes 0 to 63 take the
                    ' top loss and 64 to 127 the bottom loss. On track 1 from 400 to 440 mm,
                    ' indexes 20 to 24 carry the top loss and 84 to 88 the bottom loss.
                    floats.AddRange(Enumerable.Range(0, 128).Select(Function(s) CSng(If(hit AndAlso s Mod 64 >= 20 AndAlso s Mod 64 <= 24, If(s < 64, p.Item3, p.Item4), 0))))
                Next
                ' The track's Y position comes from the plate's own GetTrackY and is rounded to a
                ' whole number for the start and end points.
                Dim y = CInt(plate.GetTrackY(t))
                plate.Tracks.Add(New FM3.Track With {.Number = t, .Start = New Drawing.Point(0, y), .Finish = New Drawing.Point(1000, y),
                    .Data = Convert.ToBase64String(floats.SelectMany(AddressOf BitConverter.GetBytes).ToArray())})
            Next
            ' Plate folders are named A1 for the annular and like R1-P2 for rectangular plates.
            Dim plateName = If(p.Item1 = 0, "A1", "R" & p.Item1 & "-P" & p.Item2)
            Directory.CreateDirectory(Path.Combine(folder, "Plates", plateName))
            Save(plate, Path.Combine(folder, "Plates", plateName, plateName & If(p.Item1 = 0, ".fm3annular", ".fm3rectangular")))
        Next
        Return Path.Combine(folder, name & ".fm3insp")
    End Function

    Private Sub Save(value As Object, file As String)
        ' The serializer is made for the runtime type, so annular and rectangular plates are
        ' written with their own members; Using closes the file when serializing ends.
        Using writer As New StreamWriter(file)
            Dim serializer As New XmlSerializer(value.GetType())
            serializer.Serialize(writer, value)
        End Using
    End Sub
End Module

''' <summary>
''' One 3D inspection, converted once by the exporter's own code (MilaBex TankFileHelper, whose queue
''' completes once per process) into the files Import3D reads.
''' </summary>
Public Class Converted3D
    Implements IDisposable

    ''' <summary>
    ''' Field initializers run in declaration order before the constructor body, so Root exists
    ''' before Write3DInspection writes into it.
    ''' </summary>
    Public ReadOnly Root As String = NewFolder()
    Public ReadOnly Inspection As String = Write3DInspection(Root)
    Public ReadOnly Output As String = Path.Combine(Root, "export")

    Public Sub New()
        Directory.CreateDirectory(Output)
        ' The consumer of the conversion queue is started on a worker task before
        ' ExportToReporting fills the queue; CompleteAdding then lets the worker end, and Wait
        ' holds the fixture until every file is converted.
        Dim worker = Threading.Tasks.Task.Run(Sub() FM3.TankFileHelper.ExportFileQueue2Queue())
        FM3.TankFileHelper.ExportToReporting(Output, FM3.TankFileHelper.LoadEmptyTank(Inspection, False), Path.Combine(Root, "Inspections"), False)
        FM3.TankFileHelper.ConvertFileQueue.CompleteAdding()
        worker.Wait()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Deletes the root folder, including the inspection and the export folder beneath it.
        Directory.Delete(Root, True)
    End Sub
End Class

''' <summary>
''' The import jobs of File > Import (full version only), each run from its menu item on files made here.
''' </summary>
Public Class ImportTests
    Implements IDisposable, IClassFixture(Of Converted3D)

    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test gets its own folder and form.
    ''' </summary>
    Private ReadOnly folder As String = NewFolder()
    Private ReadOnly converted As Converted3D
    ''' <summary>
    ''' The 3D import's working folder under the user profile; Export3D fills it and Dispose deletes
    ''' it.
    ''' </summary>
    Private ReadOnly tempExport As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "TEMP_EXPORT")
    Private ReadOnly logs As New List(Of String)
    Private ReadOnly f As Form1
    ''' <summary>
    ''' Captured before any import runs, so Dispose can undo the folder change made by the 3D
    ''' conversion.
    ''' </summary>
    Private ReadOnly startFolder As String = Environment.CurrentDirectory

    Public Sub New(converted As Converted3D)
        Me.converted = converted
        ' FULL_VERSION makes the import items available; LoadFlag starts False, so no save
        ' question appears until a test has loaded a tank.
        Form1.FULL_VERSION = True
        Common.CommonAtt.LoadFlag = False
        Forms.FormParent = New Form1
        f = Forms.FormParent
        ' The form is set as Forms.FormParent, so import code that reaches the form through that
        ' shared member works on this shown instance.
        f.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The shared flags are reset before the form is disposed, so the next test class starts
        ' with no tank counted as loaded.
        Form1.FULL_VERSION = False
        Common.CommonAtt.LoadFlag = False
        f.Dispose()
        ' The 3D conversion moves the current folder to the program's (here the test host's).
        Environment.CurrentDirectory = startFolder
        Directory.Delete(folder, True)
        If Directory.Exists(tempExport) Then Directory.Delete(tempExport, True)
    End Sub

    ''' <summary>
    ''' Runs a menu item and answers the windows the import opens: Set in the import options,
    ''' the file (Cancel for Nothing) in the file dialog, No to saving the loaded tank, OK elsewhere;
    ''' keeps the import log's text. Returns the windows' titles.
    ''' </summary>
    Private Function Run(item As ToolStripMenuItem, file As String) As List(Of String)
        Return TestUi.Answering(Sub(w As Form)
                                    Dim buttons = w.Controls.OfType(Of Button)
                                    ' In the import options, Button1 is the Set button.
                                    If TypeOf w Is ImportThreshold Then
                                        DirectCast(w, ImportThreshold).Button1.PerformClick()
                                    ElseIf TypeOf w Is Import_log Then
                                        ' The log text is kept so tests can check which plates
                                        ' were missing; the window is then closed.
                                        logs.Add(DirectCast(w, Import_log).TextBox1.Text)
                                        w.Close()
                                    ElseIf w.Text = "Open" AndAlso file Is Nothing Then
                                        ' A file argument of Nothing cancels the file dialog, as
                                        ' the cancel test needs.
                                        buttons.First(Function(b) b.Text = "Cancel").PerformClick()
                                    ElseIf w.Text = "Open" Then
                                        ' The file name box of the dialog is its editable combo
                                        ' box (DropDown style); the full path is typed there and
                                        ' Open is pressed.
                                        w.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                                        buttons.First(Function(b) b.Text = "Open").PerformClick()
                                    Else
                                        ' Any other window gets its first button labelled No or
                                        ' OK, so a save question is answered No; a window with
                                        ' neither is closed.
                                        Dim reply = buttons.FirstOrDefault(Function(b) b.Text = "No" OrElse b.Text = "OK")
                                        If reply Is Nothing Then w.Close() Else reply.PerformClick()
                                    End If
                                End Sub, Sub() item.PerformClick())
    End Function

    Private Function Plate(row As Integer, number As Integer) As DataStruct.Plate
        ' Turns 1-based row and plate numbers into array indexes, so Plate(1, 2) is
        ' Row(0).Plates(1).
        Return TankData.Tank.Row(row - 1).Plates(number - 1)
    End Function

    Private Sub WriteVsTank()
        ' Writes r1p1, r1p2 with a loss of 45, and r2p2, leaving r2p1 out so the importer must log
        ' it as missing while row 2 still gets two plates.
        WriteVsHeader(folder, "T-VS")
        WriteVsPlate(folder, 1, 1, 0)
        WriteVsPlate(folder, 1, 2, 45)
        WriteVsPlate(folder, 2, 2, 0)
    End Sub

    <Fact>
    Public Sub FloormapVsDataImportsTheFolderAndLogsTheMissingPlate()
        WriteVsTank()

        ' Any plate file of the folder can be chosen; the importer then reads the other plates
        ' from the same folder.
        Run(f.FloormapVSDataToolStripMenuItem, Path.Combine(folder, "r1p1.fm2"))

        Assert.True(Common.CommonAtt.LoadFlag)
        Assert.Equal("T-VS", TankData.Tank.TankID)
        Assert.Equal({2, 2}, TankData.Tank.Row.Select(Function(r) r.Plates.Length))
        ' Track index 1 is the second track, where WriteVsPlate puts the loss; the first defect is
        ' the reading at 400 mm on channel 6, the lowest hit channel.
        Dim defect = Plate(1, 2).Track(1).DefectArr(0)
        Assert.Equal({45, 400, 6}, {defect.Loss, defect.Distance, defect.Channel})
        Assert.Equal("-=-NOT_AVAILABLE_PLATE-=-", Plate(2, 1).Operator)
        Assert.Contains("r2p1 not found", logs.Single())
        ' The tank view's picture is expected to be drawn once the import finishes.
        Assert.NotNull(f.PictureBox1.Image)
    End Sub

    <Fact>
    Public Sub ReadingAtADistanceThatIsNotAWholeNumberLeavesTheRestOfTheTrackRead()
        WriteVsTank()
        ' A1.fma: an annular's header, then the tracks of r1p2.
        File.WriteAllLines(Path.Combine(folder, "A1.fma"), {"Number:1", "Length:2000", "Width:1000", "Radius:4500", "Height:1000",
            "Theta:10", "StartCorner:2", "Tracks:4", "Surface:Both"}.Concat(File.ReadAllLines(Path.Combine(folder, "r1p2.fm2")).Skip(14)))
        For Each name In {"r1p2.fm2", "A1.fma"}
            ' Track 2: 200 blank readings at 100.5 mm after the one at 100 mm, before the loss at 400 mm,
            ' and one at 2000.5 mm after the last reading.
            Dim lines = File.ReadAllLines(Path.Combine(folder, name)).ToList()
            ' Searches from track 2's header for its reading at 100 mm; Substring(3) below drops
            ' "100" and keeps that reading's columns.
            Dim at = lines.FindIndex(lines.IndexOf("Current Track : 2"), Function(l) l.StartsWith("100 "))
            lines.InsertRange(at + 1, Enumerable.Repeat("100.5" & lines(at).Substring(3), 200))
            ' The search for the 2000 mm reading starts at the 100 mm one, so it finds track 2's
            ' last reading and not track 1's.
            Dim last = lines.FindIndex(at, Function(l) l.StartsWith("2000 "))
            lines.Insert(last + 1, "2000.5" & lines(last).Substring(4))
            ' Track 3 runs to the datum, from a blank reading at 2000.5 mm down to 0 mm.
            Dim third = lines.IndexOf("Current Track : 3")
            lines(third + 14) = "FromDatum: False"
            ' The 201 readings start 16 lines after the track header; reversing them makes the
            ' track run from 2000 mm down to 0.
            lines.Reverse(third + 16, 201)
            ' After the reversal, the first reading is the 2000 mm one, so Substring(4) drops
            ' "2000" and keeps its columns for the extra reading.
            lines.Insert(third + 16, "2000.5" & lines(third + 16).Substring(4))
            File.WriteAllLines(Path.Combine(folder, name), lines)
        Next

        Run(f.FloormapVSDataToolStripMenuItem, Path.Combine(folder, "r1p1.fm2"))

        Dim track = Plate(1, 2).Track(1)
        ' The defect is still found at 400 mm after the 200 readings at 100.5 mm, and the reading
        ' at 2000.5 mm does not lengthen the track beyond 2000.
        Assert.Equal({45, 400, 6, 2000}, {track.DefectArr(0).Loss, track.DefectArr(0).Distance, track.DefectArr(0).Channel, track.Length})
        Dim annular = TankData.Annular_tracks.Annular(0).Annular_track(1)
        Assert.Equal({45, 400, 6, 2000}, {annular.DefectArr(0).Loss, annular.DefectArr(0).Distance, annular.DefectArr(0).Channel, annular.Length})
        ' Track index 2 is the third track, which runs towards the datum.
        Assert.Equal({2000, 2000}, {Plate(1, 2).Track(2).Length, TankData.Annular_tracks.Annular(0).Annular_track(2).Length})
    End Sub

    <Fact>
    Public Sub CancelledFileDialogImportsNothingAndReportsNoSuccess()
        ' With no file given, Run cancels the file dialog.
        Dim seen = Run(f.FloormapVSDataToolStripMenuItem, Nothing)

        Assert.Contains("Open", seen)
        Assert.False(Common.CommonAtt.LoadFlag)
        Assert.Empty(logs)
    End Sub

    <Fact>
    Public Sub PlateWithoutItsRowHeaderIsLoggedAndLeftUnavailable()
        WriteVsTank()
        ' Overwrites r1p1 with a first header line of "Rows", so that plate cannot be read while
        ' the others can.
        WriteVsPlate(folder, 1, 1, 0, "Rows")

        Run(f.FloormapVSDataToolStripMenuItem, Path.Combine(folder, "r1p2.fm2"))

        Assert.Contains("r1p1.fm2 does not exist", logs.Single())
        Assert.Equal("-=-NOT_AVAILABLE_PLATE-=-", Plate(1, 1).Operator)
        Assert.Equal(45, Plate(1, 2).Track(1).DefectArr(0).Loss)
    End Sub

    <Fact>
    Public Sub AdditionalFloormapVsDataAddsPlatesToTheLoadedTank()
        WriteVsTank()
        ' A tank is loaded first; the second folder holds only r2p1, with a loss of 75.
        Run(f.FloormapVSDataToolStripMenuItem, Path.Combine(folder, "r1p1.fm2"))
        Dim more = NewFolder()
        WriteVsHeader(more, "T-VS")
        WriteVsPlate(more, 2, 1, 75)

        Try
            Run(f.AdditionalFloormapVSDataToolStripMenuItem, Path.Combine(more, "r2p1.fm2"))
        Finally
            Directory.Delete(more, True)
        End Try

        Assert.Equal(45, Plate(1, 2).Track(1).DefectArr(0).Loss)
        Assert.Equal(75, Plate(2, 1).Track(1).DefectArr(0).Loss)
        ' The added plate replaces the one the first import had marked as not available.
        Assert.NotEqual("-=-NOT_AVAILABLE_PLATE-=-", Plate(2, 1).Operator)
    End Sub

    <Fact>
    Public Sub Floormap2000DataImportsPlaFilesWithTheirNotScannedAreas()
        WritePla(folder, 1, 1, 0)
        WritePla(folder, 1, 2, 55)
        WritePla(folder, 2, 1, 0)
        ' The .not file marks track 1 of r1p1 as not scanned from 0 to 300 mm; it is stored on
        ' track index 0.
        File.WriteAllLines(Path.Combine(folder, "r1p1.not"), {"track" & vbTab & "start" & vbTab & "end", "1" & vbTab & "0" & vbTab & "300"})

        Run(f.Floormap2000DataToolStripMenuItem, Path.Combine(folder, "r1p1.pla"))

        Assert.True(Common.CommonAtt.LoadFlag)
        Assert.Equal("T-2000", TankData.Tank.TankID)
        Assert.Equal({2, 1}, TankData.Tank.Row.Select(Function(r) r.Plates.Length))
        ' Defect index 1 is the second reading of track 2; index 0 is the channel-3 reading at 100
        ' mm that every track has.
        Dim defect = Plate(1, 2).Track(1).DefectArr(1)
        Assert.Equal({55, 400, 6}, {defect.Loss, defect.Distance, defect.Channel})
        Assert.Equal(300, Plate(1, 1).Track(0).NotsArr(0).Ends)
    End Sub

    <Fact>
    Public Sub TenRowsKeepEachRowsPlateCountThoughRowTenIsListedFirst()
        ' Rows 1 to 10 get one plate each and row 10 a second one; in text order r10p1 comes
        ' before r1p1, which the importer must not let change any row's plate count.
        For r = 1 To 10
            WritePla(folder, r, 1, 0)
            WriteVsPlate(folder, r, 1, 0)
        Next
        WritePla(folder, 10, 2, 0)
        WriteVsPlate(folder, 10, 2, 0)
        WriteVsHeader(folder, "T-VS")

        Run(f.Floormap2000DataToolStripMenuItem, Path.Combine(folder, "r1p1.pla"))
        Assert.Equal({1, 1, 1, 1, 1, 1, 1, 1, 1, 2}, TankData.Tank.Row.Select(Function(r) r.Plates.Length))
        Run(f.FloormapVSDataToolStripMenuItem, Path.Combine(folder, "r1p1.fm2"))
        Assert.Equal({1, 1, 1, 1, 1, 1, 1, 1, 1, 2}, TankData.Tank.Row.Select(Function(r) r.Plates.Length))
    End Sub

    <Fact>
    Public Sub PlateFileNamedOutsideTheRowPlatePatternFailsTheImport()
        WriteVsTank()
        ' The copy's name does not fit the row and plate pattern, and the import is expected to
        ' fail without writing a log.
        File.Copy(Path.Combine(folder, "r1p1.fm2"), Path.Combine(folder, "r1p1 - Copy.fm2"))

        Run(f.FloormapVSDataToolStripMenuItem, Path.Combine(folder, "r1p1.fm2"))

        Assert.False(Common.CommonAtt.LoadFlag)
        Assert.Empty(logs)
    End Sub

    ''' <summary>
    ''' Puts the tank header and the named plates of the converted inspection where the 3D import reads them.
    ''' </summary>
    Private Sub Export3D(ParamArray plates() As String)
        ' The folder is emptied on every call, so only the plates named in this call are present.
        If Directory.Exists(tempExport) Then Directory.Delete(tempExport, True)
        Directory.CreateDirectory(tempExport)
        For Each file In Directory.GetFiles(converted.Output)
            ' The tank header file (.ivs) is always copied; other files only if their name without
            ' extension is one of the named plates.
            If file.EndsWith(".ivs") OrElse plates.Contains(Path.GetFileNameWithoutExtension(file)) Then
                IO.File.Copy(file, Path.Combine(tempExport, Path.GetFileName(file)))
            End If
        Next
    End Sub

    <Fact>
    Public Sub Floormap3DDataImportsBothSurfacesOfTheConvertedInspection()
        ' r2p1 is left out, so it must be logged as missing and marked as not available.
        Export3D("r1p1", "r1p2", "r2p2", "A1")

        Dim seen = Run(f.Floormap3DDataToolStripMenuItem, converted.Inspection)

        Assert.Contains("Open", seen)
        Assert.True(Common.CommonAtt.LoadFlag)
        Assert.Equal("T-3D", TankData.Tank.TankID)
        Dim top = Plate(1, 2).Track(0).DefectArr(0)
        ' In the 3D data the loss lies on the first track; a top-surface loss is expected with
        ' TopOrBottom 100 and a bottom-surface loss with 0.
        Assert.Equal({40, 100}, {top.Loss, top.TopOrBottom})
        Dim bottom = Plate(2, 2).Track(0).DefectArr(0)
        Assert.Equal({70, 0}, {bottom.Loss, bottom.TopOrBottom})
        Assert.Equal("-=-NOT_AVAILABLE_PLATE-=-", Plate(2, 1).Operator)
        Assert.Contains("r2p1 not found", logs.Single())
        ' The annular's tracks and its discontinuities of both surfaces are drawn on the Tank View.
        Dim annular = GraphicsData.DrawData.Annular_data(0).TrackArr(0)
        Assert.True(annular.Rect.Width > 0)
        Assert.Equal({40, 70}, annular.TrackDefect.Where(Function(d) d.Rect.Width > 0).Select(Function(d) d.Loss).Distinct().OrderBy(Function(l) l))
    End Sub

    <Fact>
    Public Sub AdditionalFloormap3DDataAddsPlatesToTheLoadedTank()
        ' The first import leaves out r1p2; the second export holds only r1p2, which the
        ' additional import adds next to r2p2.
        Export3D("r1p1", "r2p2")
        Run(f.Floormap3DDataToolStripMenuItem, converted.Inspection)
        Export3D("r1p2")

        Run(f.AdditionalFloormap3DDataToolStripMenuItem, converted.Inspection)

        Assert.Equal(40, Plate(1, 2).Track(0).DefectArr(0).Loss)
        Assert.Equal(70, Plate(2, 2).Track(0).DefectArr(0).Loss)
    End Sub

    <Fact>
    Public Sub RecoverReadsTheLastConversionWithoutAskingForAFile()
        ' Recover reads what is already in TEMP_EXPORT, so no file dialog is expected and no file
        ' is given to Run.
        Export3D("r1p1", "r1p2", "r2p1", "r2p2")

        Dim seen = Run(f.RecoverImportedFloormap3DDataToolStripMenuItem, Nothing)

        Assert.DoesNotContain("Open", seen)
        Assert.Equal("T-3D", TankData.Tank.TankID)
        Assert.Equal({2, 2}, TankData.Tank.Row.Select(Function(r) r.Plates.Length))
        Assert.Equal(70, Plate(2, 2).Track(0).DefectArr(0).Loss)
    End Sub
End Class
