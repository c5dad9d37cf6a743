Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' The data jobs from their menus: save, load (also from the start wizard), the demo tank shipped in Demo\,
''' replacing one plate and creating a new tank. Each test starts a fresh Form1 and answers its windows with
''' the files given.
''' </summary>
Public Class DataJobTests
    Implements IDisposable

    Private ReadOnly Folder As String = ImportFiles.NewFolder()
    Private Main As Form1

    ''' <summary>
    ''' Starts the program's main form; Full starts it as the licensed version.
    ''' </summary>
    Private Sub Start(Optional ByVal Full As Boolean = False)
        Form1.FULL_VERSION = Full
        Common.CommonAtt.LoadFlag = False
        Forms.FormParent = New Form1
        Main = Forms.FormParent
        Main.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Form1.FULL_VERSION = False
        If Main IsNot Nothing Then Main.Dispose()
        ' libgdiplus frees fonts unsafely while another thread makes them: finalize them here, at rest.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        Directory.Delete(Folder, True)
    End Sub

    ''' <summary>
    ''' Answers a file dialog with FileName and any other window with the first of Replies among its
    ''' buttons (or closes it), then returns the windows' titles.
    ''' </summary>
    Private Shared Function Run(ByVal work As Action, ByVal FileName As String, ParamArray Replies() As String) As List(Of String)
        Return TestUi.Answering(
            Sub(f)
                If f.GetType().Name = "DialogForm" Then
                    TestUi.AnswerFileDialog(f, FileName)
                Else
                    Dim named = Function(t As String) TestUi.AllControls(f).OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = t)
                    Dim reply = Replies.Select(named).FirstOrDefault(Function(b) b IsNot Nothing)
                    If reply Is Nothing Then f.BeginInvoke(New Action(AddressOf f.Close)) Else f.BeginInvoke(New Action(AddressOf reply.PerformClick))
                End If
            End Sub, work)
    End Function

    Private Shared Function Bytes(ByVal value As Object) As Byte()
        Using m As New MemoryStream
            Dim f As New BinaryFormatter
            f.Serialize(m, value)
            Return m.ToArray()
        End Using
    End Function

    ''' <summary>The Tank View shows a drawing across its middle.</summary>
    Private Sub AssertTankDrawn()
        Dim view As New Drawing.Bitmap(Main.PictureBox1.Image)
        Assert.Contains(Enumerable.Range(0, view.Width), Function(x) view.GetPixel(x, view.Height \ 2).ToArgb() <> Drawing.Color.White.ToArgb())
    End Sub

    ''' <summary>Turns the north as TrackBar19's Scroll does.</summary>
    Private Sub SetNorth(ByVal Angle As Integer)
        Main.TrackBar19.Value = Angle
        Main.ChangeNorthDirection()
    End Sub

    Private Sub LoadDemo(Optional ByVal Full As Boolean = False)
        Start(Full)
        Run(Sub() Main.LoadTestExampleToolStripMenuItem.PerformClick(), "", "No")
    End Sub

    Private Function Save(ByVal FileName As String, ParamArray Replies() As String) As List(Of String)
        Return Run(Sub() Main.SaveToolStripMenuItem.PerformClick(), FileName, Replies)
    End Function

    <Fact>
    Public Sub LoadDemoTankShowsTheDemoShippedBesideTheProgram()
        LoadDemo()
        Dim angle = TankData.Tank.Annular.AngleOffset
        Main.TrackBar6.Value = angle + 20
        SetNorth(291)

        Run(Sub() Main.LoadTestExampleToolStripMenuItem.PerformClick(), "", "No")

        Assert.Equal({angle, angle}, {TankData.Tank.Annular.AngleOffset, Main.TrackBar6.Value})
        Assert.Equal(180, Main.TrackBar19.Value)
        Assert.Equal("North Direction: 0 degrees", Main.Label140.Text)
        Assert.True(Common.CommonAtt.Success)
        Assert.Equal("Demo", TankData.Tank.TankID)
        Assert.Equal({2, 3, 2}, TankData.Tank.Row.Select(Function(r) r.Plates.Length))
        Assert.Equal(8, TankData.Tank.Annular.NoOfPlates)
        Assert.NotEmpty(TankData.Tank.Row(1).Plates(0).DefectRectangles)
        AssertTankDrawn()
    End Sub

    ''' <summary>The start wizard, on a fresh start.</summary>
    Private Function StartWizard(Optional ByVal Full As Boolean = False) As Wizard
        Start(Full)
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of Wizard).Single(Function(w) w.Owner Is Main)
    End Function

    <Fact>
    Public Sub StartWizardLoadsATankFileAndDrawsIt()
        Form1.DrawWithLoad = False ' as the program starts
        Dim wizard = StartWizard()

        Run(Sub() wizard.Button1.PerformClick(), Path.Combine(Path.GetDirectoryName(GetType(Form1).Assembly.Location), "Demo", "Demo.tkf"))

        Assert.Equal("Demo", TankData.Tank.TankID)
        Assert.Contains("Company: Demo Company", Main.Label1.Text)
        Assert.Equal("North Direction: 0 degrees", Main.Label140.Text)
        AssertTankDrawn()
    End Sub

    <Fact>
    Public Sub StartWizardComesBackWhenThe3DConversionWritesNoTopFile()
        Dim wizard = StartWizard(Full:=True)
        Dim inspection = Path.Combine(Folder, "T.fm3insp")
        File.WriteAllText(inspection, "")

        Run(Sub() wizard.BtnImportFM3D.PerformClick(), inspection, "Set")

        Assert.True(wizard.Visible)
    End Sub

    <Fact>
    Public Sub StartWizardShowsTheAnnularPanelAfterAFloormap2000Import()
        Dim wizard = StartWizard(Full:=True)
        ImportFiles.WritePla(Folder, 1, 1, 0)

        Run(Sub() wizard.Button3.PerformClick(), Path.Combine(Folder, "r1p1.pla"), "Set", "OK")

        Assert.Equal("T-2000", TankData.Tank.TankID)
        Assert.True(wizard.Visible)
        Assert.Equal(0, wizard.Controls.GetChildIndex(wizard.Panel4))
    End Sub

    <Fact>
    Public Sub SaveWritesTheTankFileAndItsPartsIntoAFolderNamedAfterIt()
        LoadDemo()

        Dim seen = Save(Path.Combine(Folder, "T1.tkf"), "OK")

        Assert.Contains("Save Tank", seen)
        Dim saved = Directory.GetFiles(Path.Combine(Folder, "T1")).Select(Function(f) Path.GetFileName(f))
        For Each part In {"T1.tkf", "Annular_Patches.dat", "Direction.dat", "Direction_Show.dat", "Setup.dat", "Common.dat", "CompanyLogo.dat",
                          "Thickness.dat", "Outer_rings.dat", "Annular_tracks.dat", "Comments.dat", "r1p1.plf", "r2p3.plf", "r3p2.plf",
                          "pictures.dat", "annular_type.dat", "Import_Threshold.dat"}
            Assert.Contains(part, saved)
        Next
    End Sub

    <Fact>
    Public Sub SavingOverAnExistingTankAsksAndNoKeepsIt()
        LoadDemo()
        Save(Path.Combine(Folder, "T1.tkf"), "OK")
        Dim tkf = Path.Combine(Folder, "T1", "T1.tkf")
        Dim before = File.ReadAllBytes(tkf)
        TankData.Tank.TankID = "Changed"

        Dim seen = Save(tkf, "OK", "No")

        Assert.Contains("Overwrite file 'T1.tkf'", seen)
        Assert.Equal(before, File.ReadAllBytes(tkf))
    End Sub

    <Fact>
    Public Sub LoadReadsBackTheSavedTankEqual()
        LoadDemo()
        TankData.Tank.TankID = "Round trip"
        Common.CommonAtt.importThreshold = 35
        SetNorth(291)
        Dim plates = TankData.Tank.Row.SelectMany(Function(r) r.Plates).Select(Function(p) Bytes(p)).ToList()
        Dim annulars = Bytes(TankData.Annular_tracks)
        Save(Path.Combine(Folder, "T1.tkf"), "OK")
        TankData.Tank = New DataStruct.Tank
        TankData.Annular_tracks = New DataStruct.Outer_Annulars_track_data
        Common.CommonAtt.importThreshold = 0
        SetNorth(180)

        Run(Sub() Main.LoadTankToolStripMenuItem.PerformClick(), Path.Combine(Folder, "T1", "T1.tkf"), "No")

        Assert.Equal("Round trip", TankData.Tank.TankID)
        Assert.Equal(35, Common.CommonAtt.importThreshold)
        Assert.Equal({291, 291}, {Common.CommonAtt.NorthAngle, Main.TrackBar19.Value})
        Assert.Equal("North Direction: 111 degrees", Main.Label140.Text)
        Assert.Equal(plates, TankData.Tank.Row.SelectMany(Function(r) r.Plates).Select(Function(p) Bytes(p)).ToList())
        Assert.Equal(annulars, Bytes(TankData.Annular_tracks))
    End Sub

    <Fact>
    Public Sub AnImportedTankIsSavedWithTheNorthItShows()
        LoadDemo(Full:=True)
        SetNorth(291) ' the import shows the new tank at 0 degrees
        AnnularPatch.AnnularPatches.Annular_Patch = {New AnnularPatch.d With {.PatchPlate = {New DataStruct.Patch With {.Width = 50}}}}
        Dim patches = Bytes(AnnularPatch.AnnularPatches)
        Run(Sub() Main.FloormapVSDataToolStripMenuItem.PerformClick(), "", "Set", "Cancel", "OK") ' Cancel at the save prompt
        Assert.Equal(patches, Bytes(AnnularPatch.AnnularPatches))
        ImportFiles.WriteVsHeader(Folder, "T-VS")
        ImportFiles.WriteVsPlate(Folder, 1, 1, 0)
        Run(Sub() Main.FloormapVSDataToolStripMenuItem.PerformClick(), Path.Combine(Folder, "r1p1.fm2"), "Set", "No", "OK")
        Save(Path.Combine(Folder, "T1.tkf"), "OK")

        Run(Sub() Main.LoadTankToolStripMenuItem.PerformClick(), Path.Combine(Folder, "T1", "T1.tkf"), "No")

        Assert.Equal("T-VS", TankData.Tank.TankID)
        Assert.Equal("North Direction: 0 degrees", Main.Label140.Text)
    End Sub

    <Fact>
    Public Sub LoadingAFileThatIsNoTankFailsAndKeepsTheTank()
        LoadDemo()
        Dim bad = Path.Combine(Folder, "Bad.tkf")
        File.WriteAllText(bad, "not a tank")

        Dim seen = Run(Sub() Main.LoadTankToolStripMenuItem.PerformClick(), bad, "No", "OK")

        Assert.Contains("Input Error", seen)
        Assert.Equal("Demo", TankData.Tank.TankID)
    End Sub

    <Fact>
    Public Sub TankComparisonLoadsASavedTankBesideTheCurrentOne()
        LoadDemo()
        TankData.Tank.TankID = "Second"
        Save(Path.Combine(Folder, "T2.tkf"), "OK")
        TankData.Tank.TankID = "Demo"
        Main.TabControl1.SelectedIndex = 3
        Dim zoom = Common.CommonAtt.ZoomFactor

        ' A cancelled file dialog loads nothing and leaves the comparison's buttons off.
        TestUi.Answering(Sub(f) f.BeginInvoke(New Action(AddressOf f.Close)), Sub() Main.Button20.PerformClick())
        Assert.False(Main.Button11.Enabled)

        Run(Sub() Main.Button20.PerformClick(), Path.Combine(Folder, "T2", "T2.tkf"), "No")

        Assert.Equal("Second", TankData.SecTank.TankID)
        Assert.Equal("Demo", TankData.Tank.TankID)
        Assert.True(Main.Button11.Enabled)
        ' The Tank View keeps its zoom (0.8 after the load) through the comparison.
        Assert.Equal(zoom, Common.CommonAtt.ZoomFactor)
    End Sub

    ''' <summary>
    ''' Picks row 2, plate 1 on the Edit Data tab and replaces it with File through Button55, then returns
    ''' the windows' titles.
    ''' </summary>
    Private Function ReplacePlate(ByVal File As String) As List(Of String)
        Main.TabControl1.SelectedIndex = 2
        Main.ComboBox7.Text = "2"
        Main.ComboBox6.Text = "1"
        Return Run(Sub() Main.Button55.PerformClick(), File, "OK")
    End Function

    <Fact>
    Public Sub ReplacePlateTakesThePlateFromAnFm2File()
        LoadDemo(Full:=True)
        Dim others = Bytes(TankData.Tank.Row(0).Plates)
        ImportFiles.WriteVsPlate(Folder, 2, 1, 60)

        ReplacePlate(Path.Combine(Folder, "r2p1.fm2"))

        Assert.Equal(2000.0, TankData.Tank.Row(1).Plates(0).PlateLength)
        Assert.Equal(1000.0, TankData.Tank.Row(1).Plates(0).PlateWidth)
        Assert.Equal(others, Bytes(TankData.Tank.Row(0).Plates))
    End Sub

    <Fact>
    Public Sub ReplacePlateLeavesThePlateWhenTheFileHasNoPlateHeader()
        LoadDemo(Full:=True)
        Dim before = Bytes(TankData.Tank.Row(1).Plates(0))
        ImportFiles.WriteVsPlate(Folder, 2, 1, 60, firstWord:="Line")

        ReplacePlate(Path.Combine(Folder, "r2p1.fm2"))

        Assert.Equal(before, Bytes(TankData.Tank.Row(1).Plates(0)))
    End Sub

    <Fact>
    Public Sub ReplacePlateReportsAFileThatBreaksOffAfterItsHeader()
        LoadDemo(Full:=True)
        File.WriteAllLines(Path.Combine(Folder, "r2p1.fm2"), {"Row:2", "Plate:1"})

        Dim seen = ReplacePlate(Path.Combine(Folder, "r2p1.fm2"))

        Assert.Contains("Tankview Inspection Mapping System", seen)
    End Sub

    ''' <summary>
    ''' Runs Create New Tank from the test's folder, which holds TankFileGenerator\, with the mouse as a user
    ''' does: File, its first item, then in the generator (a program of its own) the button on its bottom row
    ''' at X from its left ("48" Create, "WIDTH-174" Cancel), after the xdotool Keys typed over it. A window that ignored the click is killed after
    ''' 3 s and the clicks end with code 1 (as when no window came within 30 s).
    ''' </summary>
    Private Sub CreateNewTank(ByVal X As String, Optional ByVal Keys As String = "")
        Dim here = Environment.CurrentDirectory
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Main.Location = Drawing.Point.Empty
        Dim file = Main.FileToolStripMenuItem.Bounds
        Dim at = Main.MenuStrip1.PointToScreen(New Drawing.Point(file.X + 10, file.Bottom + 12))
        Dim clicks = Process.Start(New ProcessStartInfo("sh", "-c ""xdotool mousemove " & at.X & " " & at.Y - file.Height & " click 1 sleep 1 mousemove " & at.X & " " & at.Y & " click 1 && eval $(timeout 30 xdotool search --sync --name 'Create a new tank' getwindowgeometry --shell) && xdotool mousemove --window $WINDOW $((" & X & ")) $((HEIGHT-23)) " & Keys & " click 1 sleep 3 && ! xdotool search --name 'Create a new tank' windowkill""") With {.UseShellExecute = False})
        Try
            Run(Sub()
                    While Not clicks.WaitForExit(20)
                        Application.DoEvents()
                    End While
                End Sub, "", "OK")
        Finally
            Environment.CurrentDirectory = here
            If Not clicks.HasExited Then clicks.Kill()
        End Try
        Assert.Equal(0, clicks.ExitCode)
    End Sub

    <Fact>
    Public Sub CreateNewTankImportsTheTankTheGeneratorWrites()
        Start(Full:=True)

        ' Annular plates (the tenth field after the Tank ID): 8.
        CreateNewTank("48", "key " & String.Join(" ", Enumerable.Repeat("Tab", 10)) & " End BackSpace 8")

        Assert.Equal("New tank", TankData.Tank.TankID)
        Assert.Equal({3, 3}, TankData.Tank.Row.Select(Function(r) r.Plates.Length))
        ' Its annulars start from a corner the views draw: 2 (bottom left) or 3 (bottom right).
        Assert.Contains(TankData.Annular_tracks.Annular(0).StartCorner, {2, 3})
        ' Its tracks run the plate's length, so the views draw them.
        Assert.Equal(TankData.Annular_tracks.Annular(0).platelength, TankData.Annular_tracks.Annular(0).Annular_track(0).Length)
    End Sub

    <Fact>
    Public Sub CreateNewTankImportsNothingWhenTheGeneratorIsCancelled()
        LoadDemo(Full:=True)

        CreateNewTank("WIDTH-174")

        Assert.Equal("Demo", TankData.Tank.TankID)
    End Sub
End Class
