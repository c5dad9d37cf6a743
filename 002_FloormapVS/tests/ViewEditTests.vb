' Tests that drive a shown Form1 loaded with the demo tank, mostly by calling its controls'
' protected On* methods through reflection rather than sending real input, so handlers run
' whatever the controls' visibility or expansion. LoadDemo builds the form, loads the demo while
' closing any modal window, and waits for the side panel's sliding thread; Dispose resets the
' full-version flag and disposes the form. TankData, GraphicsData, SinglePlateStruct and
' Common.CommonAtt are shared state: tests read the drawn rectangles from them to aim mouse events
' at plates and discontinuities, and reset shared settings they change. Modal windows are answered
' through TestUi.Answering, often with Press.
Imports System.Drawing
Imports System.Reflection

''' <summary>
''' The view and edit jobs on the demo tank (Load Demo Tank): Tank View, Plate View, Statistics, Edit
''' Data, Tank and Plate Comparison, Tank Customisation, Weld Inspection, patch plates and units.
''' Each test drives the job's control or handler on a shown Form1 and checks TankData or what was
''' drawn. Editing needs the full version, which the edit tests set themselves.
''' </summary>
Public Class ViewEditTests
    Implements IDisposable

    ''' <summary>
    ''' Public and non-public instance members in one mask, so the same reflection calls reach
    ''' protected On* methods, WithEvents properties and private fields.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
    ''' <summary>
    ''' Set by each test's LoadDemo; xUnit makes a new instance of the class for each test and calls
    ''' Dispose after it.
    ''' </summary>
    Private f As Form1

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Put back so a later test that does not ask for the full version starts read-only.
        Form1.FULL_VERSION = False
        f.Dispose()
        ' libgdiplus frees fonts and regions unsafely while another thread draws: finalize them here, at rest.
        GC.Collect()
        ' Blocks until the finalizers queued by Collect have run, so none of them runs while the
        ' next test draws.
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>
    ''' A shown Form1 with the demo tank loaded: 3 rows (2, 3 and 2 plates) and 8 annular plates.
    ''' </summary>
    Private Sub LoadDemo(Optional Full As Boolean = False)
        ' Set first, so everything the new form and the demo load do runs in the chosen mode.
        Form1.FULL_VERSION = Full
        Common.CommonAtt.LoadFlag = False
        Forms.FormParent = New Form1
        f = Forms.FormParent
        f.Show()
        ' A fixed size keeps the drawn layout, and so the rectangles the tests aim their mouse
        ' events at, the same on any screen.
        f.Size = New Size(1400, 900)
        ' With no answer, Answering closes each modal window the demo load opens.
        TestUi.Answering(Nothing, Sub() f.LoadTestExample())
        ' The side panel's group boxes slide open on their own thread; mouse moves on the maps are
        ' ignored until it ends.
        Dim scrolling = GetType(Form1).GetField("ScrollInProgress", Flags)
        ' WaitUntil gives up silently after about 5 seconds; a test whose mouse moves were then
        ' ignored fails at its own assertions instead.
        WaitUntil(Function() Not CBool(scrolling.GetValue(f)))
    End Sub

    ''' <summary>Pumps messages until done holds, for at most 5 seconds.</summary>
    Private Shared Sub WaitUntil(done As Func(Of Boolean))
        ' 200 passes of a 25 ms sleep give the 5 second bound, not counting the time done and
        ' DoEvents take.
        For i = 1 To 200
            If done() Then Exit For
            ' DoEvents runs queued messages, including calls a worker thread queued with
            ' BeginInvoke, so state set on the UI thread can arrive before done is checked again.
            Application.DoEvents()
            Threading.Thread.Sleep(25)
        Next
    End Sub

    Private Shared Sub Raise(c As Object, method As String, e As EventArgs)
        ' The method is found by its exact argument type, for example OnMouseMove(MouseEventArgs)
        ' or OnKeyUp(KeyEventArgs), so overloads with other arguments don't make the lookup
        ' ambiguous; invoking it raises the event as the control itself would.
        c.GetType().GetMethod(method, Flags, Nothing, {e.GetType()}, Nothing).Invoke(c, {e})
    End Sub

    ''' <summary>Runs a control's Click handlers, whether or not its group box is expanded.</summary>
    Private Shared Sub Click(c As Control)
        ' Unlike Button.PerformClick, which does nothing for a control that can't be selected,
        ' OnClick raises Click for a hidden or collapsed control too.
        Raise(c, "OnClick", EventArgs.Empty)
    End Sub

    Private Shared Function Mouse(x As Double, y As Double, Optional b As MouseButtons = MouseButtons.Left) As MouseEventArgs
        ' One click and no wheel delta; CInt rounds halves to even, so a centre at 10.5 becomes 10
        ' and 11.5 becomes 12.
        Return New MouseEventArgs(b, 1, CInt(x), CInt(y), 0)
    End Function

    Private Shared Sub Drag(c As Control, x0 As Double, y0 As Double, x1 As Double, y1 As Double)
        ' A move with no button first, so the handlers find what lies under the start point, as
        ' they would before a real press.
        Raise(c, "OnMouseMove", Mouse(x0, y0, MouseButtons.None))
        Raise(c, "OnMouseDown", Mouse(x0, y0))
        ' A single move with the left button held: the drag path is only its start and end.
        Raise(c, "OnMouseMove", Mouse(x1, y1))
        Raise(c, "OnMouseUp", Mouse(x1, y1))
    End Sub

    Private Shared Function Slide(t As TrackBar, value As Integer) As TrackBar
        ' Setting Value alone may not run the form's handlers, so both the scroll and the release
        ' handlers are raised, whichever of them the form acts on.
        t.Value = value
        Raise(t, "OnScroll", EventArgs.Empty)
        Raise(t, "OnMouseUp", Mouse(1, 1))
        Return t
    End Function

    ''' <summary>The Tank View zoom slider, which the form keeps Protected.</summary>
    Private Function TrackBar1() As TrackBar
        Return CType(GetType(Form1).GetProperty("TrackBar1", Flags).GetValue(f), TrackBar)
    End Function

    ''' <summary>Answers a window by clicking the first of the named buttons it has, else closes it.</summary>
    Private Shared Sub Press(w As Form, ParamArray names() As String)
        ' Names are tried in order, and each matches a button's text with its mnemonic ampersands
        ' removed: Press(w, "No", "OK") clicks No if the window has one, else OK.
        Dim b = names.Select(Function(n) TestUi.AllControls(w).OfType(Of Button).FirstOrDefault(Function(x) x.Text.Replace("&", "") = n)).FirstOrDefault(Function(x) x IsNot Nothing)
        ' Closed when no named button is found, so the modal window does not stay open and block
        ' the work Answering runs.
        If b Is Nothing Then w.Close() Else b.PerformClick()
    End Sub

    ''' <summary>
    ''' Pixels drawn in the legend's colour for 20-30% loss, the band of most of the demo's
    ''' discontinuities (other bands' colours are shared with markers and labels).
    ''' </summary>
    Friend Shared Function BandPixels(img As Image) As Integer
        ' ToArgb compares the colour with its alpha exactly, so antialiased edge pixels in blended
        ' colours are not counted.
        Dim band = ColourClass.Colour.Less30.ToArgb
        ' Copied into a Bitmap so GetPixel can read any kind of Image.
        Dim b As New Bitmap(img)
        Dim n = 0
        ' A result of 0 means nothing in the 20-30 % colour was drawn, which the threshold and
        ' hiding tests use as "no discontinuities shown".
        For x = 0 To b.Width - 1
            For y = 0 To b.Height - 1
                If b.GetPixel(x, y).ToArgb = band Then n += 1
            Next
        Next
        Return n
    End Function

    ''' <summary>
    ''' Right-clicks a control whose handler opens a context menu, and closes the menu once it is
    ''' shown (Mono's menu loop only ends from its tracker).
    ''' </summary>
    Private Sub RightClick(c As Control, menu As ContextMenu, x As Double, y As Double)
        ' The right-click handler opens the menu, whose loop keeps the UI thread until the menu is
        ' deactivated; this second thread waits 700 ms, then queues Deactivate on the UI thread
        ' with BeginInvoke, which the menu loop runs.
        Dim closer As New Threading.Thread(Sub()
                                               Threading.Thread.Sleep(700)
                                               f.BeginInvoke(Sub()
                                                                 ' tracker is a private field of Menu, and its
                                                                 ' parameterless Deactivate is reached by reflection.
                                                                 Dim tracker = GetType(Menu).GetField("tracker", Flags).GetValue(menu)
                                                                 tracker.GetType().GetMethod("Deactivate", Flags, Nothing, Type.EmptyTypes, Nothing).Invoke(tracker, Nothing)
                                                             End Sub)
                                           End Sub)
        closer.Start()
        Raise(c, "OnMouseMove", Mouse(x, y, MouseButtons.None))
        Raise(c, "OnMouseDown", Mouse(x, y, MouseButtons.Right))
        Raise(c, "OnMouseUp", Mouse(x, y, MouseButtons.Right))
        ' The mouse-up returns only once the menu loop has ended, and Join then makes sure the
        ' closing thread is finished before the test goes on.
        closer.Join()
    End Sub

    ''' <summary>Double-clicks plate (row, plate) on the Tank View, which opens the Plate View.</summary>
    Private Sub OpenPlate(row As Integer, plate As Integer)
        ' row and plate count from 1 and DrawData's arrays from 0: OpenPlate(2, 3) aims at
        ' Row(1).PlateArr(2).
        Dim r = GraphicsData.DrawData.Row(row - 1).PlateArr(plate - 1).PlateRect
        ' The move to the plate's centre makes it the plate under the mouse, which the
        ' double-click then opens.
        Raise(f.PictureBox1, "OnMouseMove", Mouse(r.X + r.Width / 2, r.Y + r.Height / 2, MouseButtons.None))
        Raise(f.PictureBox1, "OnDoubleClick", EventArgs.Empty)
    End Sub

    Private Shared Function Defects(p As DataStruct.Plate, Optional minLoss As Integer = 1) As List(Of DataStruct.Defect)
        ' Tracks without a DefectArr are skipped; minLoss 1 leaves out entries of loss 0, and
        ' Defects(p, 77) counts those of 77 % or more.
        Return p.Track.Where(Function(t) t.DefectArr IsNot Nothing).SelectMany(Function(t) t.DefectArr).Where(Function(d) d.Loss >= minLoss).ToList()
    End Function

    Private Function EditedPlate() As DataStruct.Plate
        ' EditRow and EditPlate are 0-based indexes into TankData, kept on the form class for the
        ' plate being edited.
        Return TankData.Tank.Row(Form1.EditRow).Plates(Form1.EditPlate)
    End Function

    Private Sub OpenEditData()
        ' Editing needs the full version, so the demo is loaded with it.
        LoadDemo(True)
        f.TabControl1.SelectTab("Edit_Data")
    End Sub

    ' ---------------------------------------------------------------- Tank View

    <Fact>
    Public Sub TankViewDrawsTheTankAndItsAnnularsAndZoomsWithTheSlider()
        LoadDemo()
        ' After the load alone, the Tank View already shows pixels in the 20-30 % colour.
        Assert.True(BandPixels(f.PictureBox1.Image) > 0)
        Assert.Equal(8, TankData.Tank.Annular.NoOfPlates)
        Dim before = GraphicsData.DrawData.Row(1).PlateArr(1).PlateRect.Width
        ' Slider 25 gives zoom 2.5, a tenth of its value; from the starting zoom of 0.8 a plate's
        ' width grows by 2.5 / 0.8 = 3.125, compared to one decimal place.
        Slide(TrackBar1(), 25)
        Assert.Equal(2.5, Common.CommonAtt.ZoomFactor, 3)
        Assert.Equal(2.5 / 0.8, GraphicsData.DrawData.Row(1).PlateArr(1).PlateRect.Width / before, 1)
    End Sub

    <Fact>
    Public Sub AnnularRingIsDrawnAllRound()
        LoadDemo()
        ' On a white bitmap, any pixel below half brightness was drawn by the ring; Range(44, 12)
        ' checks x from 44 to 55 on row 200, and one dark pixel there passes.
        Using b As New Bitmap(400, 400), g = Graphics.FromImage(b)
            g.Clear(Color.White)
            Dim d As New DrawGraphicData
            d.Draw_Annular_Ring(g, 200, 200, 300, 30, 0, 30, 8, 1, f.PictureBox1, False, True, True, False, False, True, True, False)
            ' The rim at 270 degrees, between the sixth and seventh plates of eight.
            Assert.Contains(Enumerable.Range(44, 12), Function(x) b.GetPixel(x, 200).GetBrightness() < 0.5)
        End Using
    End Sub

    <Fact>
    Public Sub ZoomBoxClickScrollsTheViewAndResetViewReturns()
        LoadDemo()
        ' The load draws the demo's thumbnail, which the click redraws the view box from.
        Assert.NotNull(f.PictureBox2.Image)
        ' Zoomed to 2.5 first, so the map is larger than the view and a click in the thumbnail
        ' gives positive scroll offsets.
        Slide(TrackBar1(), 25)
        Raise(f.PictureBox2, "OnMouseUp", Mouse(20, 20))
        Assert.True(Common.CommonAtt.ScrollOffsetX > 0 AndAlso Common.CommonAtt.ScrollOffsetY > 0)
        ' Button26 resets both the zoom, back to 0.8, and the scroll offset.
        Click(f.Button26)
        Assert.Equal(0.8, Common.CommonAtt.ZoomFactor, 3)
        Assert.Equal(0.0, Common.CommonAtt.ScrollOffsetX)
    End Sub

    <Fact>
    Public Sub HidingDiscontinuitiesAndRaisingTheMinimumThresholdRemoveThemFromTheMap()
        LoadDemo()
        Assert.True(BandPixels(f.PictureBox1.Image) > 0)
        ' TrackBar2 sets MinLossThreshold; at 100 no discontinuity in the 20-30 % band is drawn,
        ' and back at 20 they return.
        Slide(f.TrackBar2, 100)
        Assert.Equal(100, Common.CommonAtt.MinLossThreshold)
        Assert.Equal(0, BandPixels(f.PictureBox1.Image))
        Slide(f.TrackBar2, 20)
        Assert.True(BandPixels(f.PictureBox1.Image) > 0)
        ' Setting Checked raises CheckedChanged directly; clearing it turns DefectCheck off and
        ' hides every discontinuity, whatever the thresholds.
        f.CheckBox3.Checked = False
        Assert.False(Common.CommonAtt.DefectCheck)
        Assert.Equal(0, BandPixels(f.PictureBox1.Image))
    End Sub

    <Fact>
    Public Sub AnnularModifierRotatesTheRingMovesItsCentreAndResetsTheAngle()
        LoadDemo()
        ' TrackBar6 sets the ring's angle offset in degrees and TrackBar13 its centre's Y offset;
        ' Button23 is checked only for putting the angle back to 0.
        Slide(f.TrackBar6, 20)
        Assert.Equal(20.0, TankData.Tank.Annular.AngleOffset)
        Slide(f.TrackBar13, 300)
        Assert.Equal(300.0, Common.CommonAtt.YAnnularOffset)
        Click(f.Button23)
        Assert.Equal(0.0, TankData.Tank.Annular.AngleOffset)
    End Sub

    <Fact>
    Public Sub TankMenuShowsOneSurfaceAtATime()
        LoadDemo()
        f.MenuItem82.PerformClick()
        Assert.Equal(Common.SurfaceType.Top, Common.CommonAtt.CurrentSurface_3D)
        f.MenuItem83.PerformClick()
        Assert.Equal(Common.SurfaceType.Bottom, Common.CommonAtt.CurrentSurface_3D)
        ' Ending on Both puts the shared surface setting back to both surfaces for later tests.
        f.MenuItem81.PerformClick()
        Assert.Equal(Common.SurfaceType.Both, Common.CommonAtt.CurrentSurface_3D)
    End Sub

    <Fact>
    Public Sub FullScreenModeDrawsTheMapAndEscapeReturns()
        LoadDemo()
        ' MenuItem10 hides the main form and opens FullScreenForm; Single fails if another test
        ' left a second one open.
        f.MenuItem10.PerformClick()
        Dim full = Application.OpenForms.OfType(Of FullScreenForm).Single()
        Assert.False(f.Visible)
        Assert.True(BandPixels(full.PictureBox1.Image) > 0)
        ' The overlay shows the discontinuity under the cursor, and nothing of it once the cursor is off the plates.
        Dim d = (From p In GraphicsData.DrawData.Row.SelectMany(Function(r) r.PlateArr), t In If(p.TrackArr, {}), x In If(t.TrackDefect, {})
                 Let at = New Point(CInt(x.Rect.X + x.Rect.Width / 2), CInt(x.Rect.Y + x.Rect.Height / 2)) Where x.Loss > 0 AndAlso t.Rect.Contains(at) Select x, at).First()
        ' d is the first discontinuity of loss above 0 whose centre lies inside its own track's
        ' rectangle, so a hover at that point finds both the track and the discontinuity.
        Raise(full.PictureBox1, "OnMouseMove", Mouse(d.at.X, d.at.Y, MouseButtons.None))
        Assert.Contains("Discontinuity Loss: " & d.x.Loss, full.Label1.Text)
        Raise(full.PictureBox1, "OnMouseMove", Mouse(1, 1, MouseButtons.None))
        ' Off the plates the label shows row 0, plate 0, an empty track and loss 0, in exactly
        ' this text with its line breaks.
        Assert.Contains("Row:0   Plate:0" & vbNewLine & "   Track: " & vbNewLine & "   Discontinuity Loss: 0" & vbNewLine, full.Label1.Text)
        ' Escape is handled on the full-screen form's own KeyUp.
        Raise(full, "OnKeyUp", New KeyEventArgs(Keys.Escape))
        Assert.True(f.Visible)
    End Sub

    <Fact>
    Public Sub LegendButtonShowsAndHidesTheLegend()
        LoadDemo()
        ' Compared with the state before the click, so the test holds whether the legend starts
        ' shown or hidden.
        Dim shown = f.Panel8.Visible
        Click(f.Button28)
        Assert.NotEqual(shown, f.Panel8.Visible)
    End Sub

    ' ---------------------------------------------------------------- Plate View

    <Fact>
    Public Sub DoubleClickOpensThePlateAndHoverReadsTheRemainingThickness()
        LoadDemo()
        ' With 8 mm plate, a 20 % loss leaves 8 × (1 − 0.20) = 6.4 mm, shown as "6.4 mm of 8  mm"
        ' with the form's two spaces.
        TankData.Thick.Thickness = 8
        OpenPlate(2, 3)
        Assert.Equal("Plate View", f.TabControl1.SelectedTab.Text)
        Assert.Equal(2, Common.CommonAtt.CurrRow)
        Assert.True(BandPixels(f.PictureBox3.Image) > 0)
        ' PlateCoor holds the rectangles of the plate the Plate View drew; the first discontinuity
        ' of exactly 20 % is hovered.
        Dim d = SinglePlateStruct.PlateCoor.Track.Where(Function(t) t.Defects IsNot Nothing).SelectMany(Function(t) t.Defects).First(Function(x) x.Loss = 20)
        Raise(f.PictureBox3, "OnMouseMove", Mouse(d.Rect.X + d.Rect.Width / 2, d.Rect.Y + d.Rect.Height / 2, MouseButtons.None))
        Assert.Equal("6.4 mm of 8  mm", f.Label149.Text)
        ' A vertical plate's transverse track shows each of its three unscanned stretches.
        Dim stretches = {New DataStruct.TransNots With {.Start = 100, .Ends = 200}, New DataStruct.TransNots With {.Start = 400, .Ends = 500}, New DataStruct.TransNots With {.Start = 700, .Ends = 800}}
        ' Plate 1 of row 1 made vertical, with one transverse track carrying three unscanned
        ' stretches: 100-200, 400-500 and 700-800.
        TankData.Tank.Row(0).Plates(0).PlateOrientation = "V"
        TankData.Tank.Row(0).Plates(0).Transverse = {New DataStruct.Trans With {.ScanDirection = "SAME", .DistanceX = 500, .Length = 3000, .DefectArr = {}, .NotsArr = stretches}}
        ' Opened again so the Plate View rebuilds PlateCoor from the changed TankData; Nots(2)
        ' having width shows the last stretch is drawn, not only the first.
        OpenPlate(1, 1)
        Assert.Equal(3, SinglePlateStruct.PlateCoor.Trans(0).Nots.Length)
        Assert.True(SinglePlateStruct.PlateCoor.Trans(0).Nots(2).Rect.Width > 0)
        ' With plate-to-front on, a plate scanned by its transverse track alone shows its defect.
        f.MenuItem44.PerformClick()
        ' With its tracks emptied the transverse track is the plate's only data, and its 25 %
        ' defect lies in the 20-30 % band that BandPixels counts.
        TankData.Tank.Row(0).Plates(0).Track = {}
        TankData.Tank.Row(0).Plates(0).Transverse(0).DefectArr = {New DataStruct.TransDefect With {.Channel = 1, .Distance = 1000, .Loss = 25}}
        OpenPlate(1, 1)
        Assert.True(BandPixels(f.PictureBox3.Image) > 0)
    End Sub

    <Fact>
    Public Sub PlateZoomScalesThePlateAndItsRulers()
        LoadDemo()
        OpenPlate(2, 3)
        Dim width = SinglePlateStruct.PlateCoor.PlateDimens.Width
        ' TrackBar12 is the Plate View zoom; both the plate's drawn width and the ruler image are
        ' checked after it.
        Slide(f.TrackBar12, 16)
        Assert.True(SinglePlateStruct.PlateCoor.PlateDimens.Width > width)
        Assert.NotNull(f.HorScaleBox.Image)
        ' Dragging pans the plate with the mouse.
        Dim left = SinglePlateStruct.PlateCoor.PlateDimens.X
        Drag(f.PictureBox3, 600, 500, 400, 400)
        ' The drag from (600, 500) to (400, 400) moves 200 pixels left, so the plate's left edge
        ' moves by −200; the vertical move is not checked here.
        Assert.Equal(left - 200, SinglePlateStruct.PlateCoor.PlateDimens.X, 0)
    End Sub

    <Fact>
    Public Sub AnnularOfA3DScanWithoutADataWidthShowsItsTracksAtTheScannersWidth()
        LoadDemo()
        ' A 3D tank whose annular files give no data width: their tracks take the scanner's width,
        ' on the ring of the Tank View and on the annular's Plate View.
        Common.CommonAtt.MachineUsed = Common.MachineType.FM3D
        ' Every annular gets a data width of 0, which with FM3D makes their tracks take
        ' TrackWidth3D.
        For a = 0 To TankData.Annular_tracks.Annular.Length - 1
            TankData.Annular_tracks.Annular(a).FloormapDataWidth = 0
        Next
        ' Slider 10 means zoom 1.0, and the slide redraws the ring, so Annular_data holds
        ' rectangles built with the changed widths.
        Slide(TrackBar1(), 10)
        Assert.Equal(Common.CommonAtt.TrackWidth3D * Common.CommonAtt.Scale, GraphicsData.DrawData.Annular_data(1).TrackArr(0).Rect.Height, 1)
        f.ComboBox13.Text = "2"
        ' Text "2" and a click choose the second annular, Annular_data(1), for the Plate View,
        ' whose track height then uses that annular's PlateViewScale.
        Click(f.ComboBox13)
        Assert.Equal(Common.CommonAtt.TrackWidth3D * AnnularStruct.AnnPlate.PlateViewScale, SinglePlateStruct.PlateCoor.Track(0).Rect.Height, 1)
    End Sub

    <Fact>
    Public Sub PlateMenuShowsTheBottomSurfaceOnly()
        LoadDemo()
        OpenPlate(2, 3)
        ' MenuItem79 is the Plate View's own surface menu, which sets the same shared
        ' CurrentSurface_3D as the Tank menu.
        f.MenuItem79.PerformClick()
        Assert.Equal(Common.SurfaceType.Bottom, Common.CommonAtt.CurrentSurface_3D)
    End Sub

    ' ---------------------------------------------------------------- Statistics

    <Fact>
    Public Sub StatisticsCountsThePlatesDiscontinuitiesInLossBands()
        LoadDemo()
        ' The test puts the Statistics page into the tab control before it can be selected by
        ' name.
        f.TabControl1.TabPages.Insert(2, f.Statistics)
        f.TabControl1.SelectTab("Statistics")
        f.RadioButton8.Checked = True
        f.ComboBox1.SelectedIndex = 1
        ' Setting SelectedIndex in code does not raise SelectionChangeCommitted, which only a
        ' user's choice raises, so it is raised here by reflection.
        Raise(f.ComboBox1, "OnSelectionChangeCommitted", EventArgs.Empty)
        f.ComboBox2.SelectedIndex = 2
        Raise(f.ComboBox2, "OnSelectionChangeCommitted", EventArgs.Empty)
        ' Row(1).Plates(2), the second row's third plate, is the plate the test checks against the
        ' chart.
        Dim plate = TankData.Tank.Row(1).Plates(2)
        Dim first = Defects(plate).Where(Function(d) d.Loss >= 20 AndAlso d.Loss <= 29).Count()
        Assert.True(first > 0)
        ' The 20-29 bar is yellow: it is drawn above the axis in the legend's 20-30 colour.
        Assert.True(BandPixels(f.PictureBox8.Image) > 0)
        ' The floor chart counts every discontinuity of a track, the last one too.
        With TankData.Tank.Row(1).Plates(2).Track(0)
            ' ReDim Preserve to the current Length adds one slot at the end, and its loss of 25
            ' checks that the last discontinuity of a track is counted.
            ReDim Preserve .DefectArr(.DefectArr.Length)
            .DefectArr(.DefectArr.Length - 1).Loss = 25
        End With
        ' The statistics are recollected straight from TankData, without going through the form.
        Call New Statistics().CollectAllPlateStatistics()
        ' The expected count covers both the floor tracks' discontinuities and the transverse
        ' tracks', as the floor chart does.
        Dim losses = TankData.Tank.Row.SelectMany(Function(r) r.Plates).SelectMany(Function(p) Defects(p).Select(Function(d) d.Loss).Concat(
            If(p.Transverse, {}).Where(Function(t) t.DefectArr IsNot Nothing).SelectMany(Function(t) t.DefectArr).Select(Function(d) d.Loss)))
        ' S2030 is checked against losses from 20 to 29 inclusive.
        Assert.Equal(losses.Count(Function(l) l >= 20 AndAlso l <= 29), TankData.Tank.Stats.S2030)
    End Sub

    ' ---------------------------------------------------------------- Edit Data

    <Fact>
    Public Sub ApplyDiscontinuityAddsItToTheTrackAtTheGivenPoint()
        OpenEditData()
        Dim before = Defects(EditedPlate(), 77).Count
        Dim tracks = EditedPlate().Track.Length
        Dim slots = EditedPlate().Track.Sum(Function(t) t.DefectArr.Length)
        ' The distance along the plate, the position across it and the loss, here 77, which
        ' Defects(EditedPlate(), 77) picks out.
        f.TextBox9.Text = "1000" : f.TextBox10.Text = "500" : f.TextBox8.Text = "77"
        Click(f.Button29)
        Assert.Equal(before + 1, Defects(EditedPlate(), 77).Count)
        ' The track's array grows by the one discontinuity, without an empty slot.
        Assert.Equal(slots + 1, EditedPlate().Track.Sum(Function(t) t.DefectArr.Length))
        ' A point in the gap between tracks 1 and 2, or in a side margin, goes to a track of the
        ' plate; no empty tracks are added.
        For Each y In {"300", "10", "1990"}
            ' 300 lies in the gap between tracks 1 and 2; 10 and 1990 lie in the side margins.
            f.TextBox9.Text = "1000" : f.TextBox10.Text = y : f.TextBox8.Text = "77"
            Click(f.Button29)
        Next
        Assert.Equal(tracks, EditedPlate().Track.Length)
        ' The first apply plus the three of the loop gives four more discontinuities of 77.
        Assert.Equal(before + 4, Defects(EditedPlate(), 77).Count)
    End Sub

    <Fact>
    Public Sub ApplyDiscontinuityOnAnAnnularDrawsItOnThePlateAndTheRing()
        OpenEditData()
        ' RadioButton20 moves editing to the annulars, and ComboBox9 index 1 chooses the second
        ' annular, Annular(1).
        f.RadioButton20.Checked = True
        f.ComboBox9.SelectedIndex = 1
        Dim slots = TankData.Annular_tracks.Annular(1).Annular_track.Sum(Function(t) t.DefectArr.Length)
        f.TextBox9.Text = "3000" : f.TextBox10.Text = "350" : f.TextBox8.Text = "60"
        Click(f.Button29)
        ' The ring's track grows by the one discontinuity, without an empty slot.
        Assert.Equal(slots + 1, TankData.Annular_tracks.Annular(1).Annular_track.Sum(Function(t) t.DefectArr.Length))
        ' Drawn within its track on the annular's plate view, then on the ring of the Tank View.
        Dim track = SinglePlateStruct.PlateCoor.Track.Single(Function(t) t.Defects IsNot Nothing AndAlso t.Defects.Any(Function(d) d.Loss = 60))
        Dim drawn = track.Defects.Single(Function(d) d.Loss = 60).Rect
        Assert.True(drawn.Width > 0 AndAlso track.Rect.Contains(drawn.X, drawn.Y))
        ' A lambda, so each call reads the annular view's current image at the discontinuity's
        ' centre.
        Dim centre = Function() CType(f.PictureBox10.Image, Bitmap).GetPixel(CInt(drawn.X + drawn.Width / 2), CInt(drawn.Y + drawn.Height / 2)).ToArgb()
        Dim shown = centre()
        ' Switching to Tank View redraws the ring, which must then hold the 60 % discontinuity
        ' with a width.
        f.TabControl1.SelectTab("Tank_View")
        Assert.Contains(GraphicsData.DrawData.Annular_data(1).TrackArr.SelectMany(Function(t) t.TrackDefect), Function(d) d.Loss = 60 AndAlso d.Rect.Width > 0)
        ' A minimum threshold above its loss takes it off the annular's view too (the maximum stays 100).
        Slide(f.TrackBar2, 70)
        ' Set to 0 then back to 1, so the selection changes and the annular's view is redrawn
        ' under the new threshold of 70.
        f.ComboBox9.SelectedIndex = 0 : f.ComboBox9.SelectedIndex = 1
        Assert.NotEqual(shown, centre())
    End Sub

    <Fact>
    Public Sub ApplyDiscontinuityOnAnAnnularLeavesTheEditedPlatesTracksAsTheyWere()
        OpenEditData()
        ' The plate last edited is an edge plate of two tracks, fewer than the annular's three.
        ReDim Preserve TankData.Tank.Row(Form1.EditRow).Plates(Form1.EditPlate).Track(1)
        f.RadioButton20.Checked = True
        f.ComboBox9.SelectedIndex = 1
        f.TextBox9.Text = "3000" : f.TextBox10.Text = "600" : f.TextBox8.Text = "60"
        Click(f.Button29)
        Assert.Contains(TankData.Annular_tracks.Annular(1).Annular_track(2).DefectArr, Function(d) d.Loss = 60)
        Assert.Equal(2, EditedPlate().Track.Length)
    End Sub

    <Fact>
    Public Sub EditDiscontinuityChangesTheLossOfTheOneUnderTheMouse()
        OpenEditData()
        ' EditPlate holds the rectangles the edit view drew, from which the right-click point is
        ' taken.
        Dim ep = SinglePlateStruct.EditPlate
        ' A discontinuity drawn inside its track's strip, where the right-click finds it.
        Dim d0 = ep.Track.Where(Function(x) x.Defects IsNot Nothing).SelectMany(
            Function(x) x.Defects.Where(Function(d) d.Loss >= 30 AndAlso d.Rect.Top >= x.Rect.Top AndAlso d.Rect.Bottom <= x.Rect.Bottom)).First()
        ' The right-click over d0 makes it the discontinuity under the mouse; MenuItem15 then
        ' edits it with the loss typed for Button29.
        RightClick(f.PictureBox10, f.ContextEditMenu, d0.Rect.X + d0.Rect.Width / 2, d0.Rect.Y + d0.Rect.Height / 2)
        f.MenuItem15.PerformClick()
        f.TextBox8.Text = "88"
        Click(f.Button29)
        ' Passes only if exactly one discontinuity of 88 % or more is on the plate afterwards.
        Assert.Single(Defects(EditedPlate(), 88))
    End Sub

    <Fact>
    Public Sub TopRightRasterReturnPassDrawsChannelsOneToSixteenInsideTheTrack()
        OpenEditData()
        ' A VS2 (NS_7) tank numbers its 16 channels from 1; track 2 of a horizontal top-right raster
        ' plate runs back from the left edge and counts them down from the track's top.
        With TankData.Tank.Row(Form1.EditRow).Plates(Form1.EditPlate)
            .PlateOrientation = "H" : .TankDatum = "TR" : .ScanMethod = "Raster"
            .Track(1).DefectArr = {New DataStruct.Defect With {.Channel = 1, .Distance = 1000, .Loss = 41},
                                   New DataStruct.Defect With {.Channel = 16, .Distance = 1000, .Loss = 42}}
        End With
        ' Set after the data and before drawing, so DrawEditPlate places the channels with this
        ' machine's 1-based numbering.
        Common.CommonAtt.MachineUsed = Common.MachineType.NS_7
        Call New DrawPlate().DrawEditPlate(Form1.EditRow, Form1.EditPlate, f.PictureBox10, Common.CommonAtt.EditPlateScale, False)
        Dim track = SinglePlateStruct.EditPlate.Track(1)
        ' The range allows one pixel either way: each rectangle's Y from Top − 1 to Bottom −
        ' Height + 1 keeps it inside the track's strip.
        Assert.All(track.Defects, Sub(d) Assert.InRange(d.Rect.Y, track.Rect.Top - 1, track.Rect.Bottom - d.Rect.Height + 1))
        ' The Plate View draws them so too.
        OpenPlate(Form1.EditRow + 1, Form1.EditPlate + 1)
        track = SinglePlateStruct.PlateCoor.Track(1)
        Assert.All(track.Defects, Sub(d) Assert.InRange(d.Rect.Y, track.Rect.Top - 1, track.Rect.Bottom - d.Rect.Height + 1))
    End Sub

    <Fact>
    Public Sub AreaSelectionDeletesTheDiscontinuitiesInside()
        OpenEditData()
        ' PlateDimens is the plate's rectangle in the edit view's pixels, which the drags below
        ' are built from.
        Dim r = SinglePlateStruct.EditPlate.PlateDimens
        Assert.NotEmpty(Defects(EditedPlate()))
        ' A drag that swings left of its start before ending right of it selects only the right half.
        Click(f.Button65)
        TestUi.Answering(Sub(w) Press(w, "Yes"), Sub()
                                                     ' The press is at the top middle, the first move
                                                     ' swings to the bottom left, then to the bottom
                                                     ' right, where the button is released: the
                                                     ' discontinuities on the left half must stay.
                                                     Raise(f.PictureBox10, "OnMouseDown", Mouse(r.X + r.Width / 2, r.Y))
                                                     Raise(f.PictureBox10, "OnMouseMove", Mouse(r.X, r.Bottom))
                                                     Raise(f.PictureBox10, "OnMouseMove", Mouse(r.Right, r.Bottom))
                                                     Raise(f.PictureBox10, "OnMouseUp", Mouse(r.Right, r.Bottom))
                                                 End Sub)
        Assert.NotEmpty(Defects(EditedPlate()))
        Click(f.Button65)
        ' A drag over the whole plate, confirmed with Yes, leaves no discontinuity of loss 1 or
        ' more.
        TestUi.Answering(Sub(w) Press(w, "Yes"), Sub() Drag(f.PictureBox10, r.X, r.Y, r.Right, r.Bottom))
        Assert.Empty(Defects(EditedPlate()))
    End Sub

    <Fact>
    Public Sub CorrosionAreaFromThreePositionsIsStoredWithItsLoss()
        OpenEditData()
        Click(f.Button60)
        ' Each typed position is added with Button50; Button52 then ends the area and opens
        ' Annular_Polygon for its loss.
        For Each p In {New Point(500, 300), New Point(1500, 300), New Point(1000, 1200)}
            f.TextBox31.Text = p.X : f.TextBox32.Text = p.Y
            Click(f.Button50)
        Next
        TestUi.Answering(Sub(w)
                             Dim a = CType(w, Annular_Polygon)
                             a.NumericUpDown1.Value = 55
                             a.Button1.PerformClick()
                         End Sub, Sub() Click(f.Button52))
        Dim area = EditedPlate().DefectPoly(0).Poly.Last()
        Assert.Equal(55, area.Loss)
        ' Take(3) compares only the three typed points, whatever Poly holds after them.
        Assert.Equal({New Point(500, 300), New Point(1500, 300), New Point(1000, 1200)}, area.Poly.Take(3).ToArray())
    End Sub

    <Fact>
    Public Sub NonScannedAreaCommentIsStoredForTheAreaRightClicked()
        OpenEditData()
        ' The right-click at (0, 0) picks the area, MenuItem52 opens the comment entry, and
        ' Button48 stores the text; any track's NotsArr holding "Sump" passes.
        RightClick(f.PictureBox10, f.ContextEditMenu, 0, 0)
        f.MenuItem52.PerformClick()
        f.TextBox30.Text = "Sump"
        Click(f.Button48)
        Dim nc = TankData.NotComments.Row(Form1.EditRow).Plates(Form1.EditPlate)
        Assert.Contains("Sump", nc.Track.Where(Function(t) t.NotsArr IsNot Nothing).SelectMany(Function(t) t.NotsArr).Select(Function(n) n.Comment))
    End Sub

    <Fact>
    Public Sub ImageMarkerIsAddedWithItsPictureAndComment()
        OpenEditData()
        Dim jpg = Path.Combine(Path.GetTempPath(), "image-marker.jpg")
        Using b As New Bitmap(40, 30)
            b.Save(jpg, Imaging.ImageFormat.Jpeg)
        End Using
        Dim r = SinglePlateStruct.EditPlate.PlateDimens
        ' The move sets the point the new image marker is placed at.
        Raise(f.PictureBox10, "OnMouseMove", Mouse(r.X + 100, r.Y + 50, MouseButtons.None))
        Dim comment = "weld crack"
        ' One answer serves both windows: the comment form takes the text, any other window is
        ' taken as the file dialog; comment is captured by the lambda, so changing it changes
        ' later answers.
        Dim answer = Sub(w As Form)
                         If TypeOf w Is Real_Representation Then
                             CType(w, Real_Representation).TextBox1.Text = comment
                             CType(w, Real_Representation).Button1.PerformClick()
                         Else
                             TestUi.AnswerFileDialog(w, jpg)
                         End If
                     End Sub
        TestUi.Answering(answer, Sub() f.MenuItem56.PerformClick())
        Dim marker = TankData.Real_Pictures.Row(Form1.EditRow).Plate(Form1.EditPlate).Real_Representation.Last()
        Assert.Equal("weld crack", marker.comment)
        Assert.Equal("image-marker.jpg", marker.picture_filename)
        ' On an annular the marker goes to the ring in the ring box; a ring with no markers yet
        ' gets its own list and leaves ring 1's markers as they were.
        f.RadioButton20.Checked = True
        f.ComboBox9.SelectedIndex = 1
        comment = "ring 1"
        TestUi.Answering(answer, Sub() f.MenuItem59.PerformClick())
        f.TextBox33.Text = "2"
        ' Enter in the ring box's KeyUp makes ring 2 current for the next marker.
        Raise(f.TextBox33, "OnKeyUp", New KeyEventArgs(Keys.Return))
        comment = "ring 2"
        TestUi.Answering(answer, Sub() f.MenuItem59.PerformClick())
        ' The shared ring number is put back to 0, the first ring, Ring(0), where "ring 1" was
        ' stored.
        Common.CommonAtt.annular_ring_number = 0
        Assert.Equal("ring 1", TankData.Real_Pictures.Ring(0).Annular(1).Real_Representation.Last().comment)
        Assert.Equal("ring 2", TankData.Real_Pictures.Ring(1).Annular(1).Real_Representation.Last().comment)
    End Sub

    <Fact>
    Public Sub SurfaceOriginSetsTheAreasDiscontinuitiesToTheBottom()
        OpenEditData()
        Dim r = SinglePlateStruct.EditPlate.PlateDimens
        ' Button66 starts the surface origin tool; the drag, one pixel inside the plate's edges,
        ' selects the area, and RadioButton2 in EditSurface chooses the bottom, stored as
        ' TopOrBottom 0.
        Click(f.Button66)
        TestUi.Answering(Sub(w)
                             CType(w, EditSurface).RadioButton2.Checked = True
                             CType(w, EditSurface).Button2.PerformClick()
                         End Sub, Sub() Drag(f.PictureBox10, r.X + 1, r.Y + 1, r.Right - 1, r.Bottom - 1))
        Assert.All(Defects(EditedPlate()), Sub(d) Assert.Equal(0, d.TopOrBottom))
    End Sub

    <Fact>
    Public Sub UtProveUpStoresTheVerifiedAreaWithItsComment()
        OpenEditData()
        Dim r = SinglePlateStruct.EditPlate.PlateDimens
        Click(f.Button67)
        TestUi.Answering(Sub(w)
                             CType(w, EditSurface).TextBox1.Text = "UT 6.1 mm"
                             CType(w, EditSurface).Button2.PerformClick()
                         End Sub, Sub() Drag(f.PictureBox10, r.X + 100, r.Y + 100, r.X + 200, r.Y + 180))
        Dim ut = EditedPlate().UTProveUp.Last()
        Assert.Equal("UT 6.1 mm", ut.Comment)
        ' A drag 100 pixels wide stores a width of 100 / Scale in plate units: a Scale of 0.1
        ' would give 1000.
        Assert.Equal(100 / SinglePlateStruct.EditPlate.Scale, ut.Rect.Width, 0)
    End Sub

    <Fact>
    Public Sub PercentageModificationRaisesTheLossesOfThePlate()
        OpenEditData()
        Dim before = Defects(TankData.Tank.Row(0).Plates(0)).Max(Function(d) d.Loss)
        ' Each apply opens Form3 through Button38; RadioButton2 chooses the plate alone and
        ' TrackBar6 the percentage. The click is queued with BeginInvoke so it runs after this
        ' answer returns, leaving Answering free to press Yes in the window it opens.
        Dim apply = Sub(PlateAlone As Boolean, Value As Integer)
                        TestUi.Answering(Sub(w)
                                             If TypeOf w Is Form3 Then
                                                 CType(w, Form3).RadioButton2.Checked = PlateAlone
                                                 CType(w, Form3).TrackBar6.Value = Value
                                                 w.BeginInvoke(Sub()
                                                                   CType(w, Form3).Button2.PerformClick()
                                                                   w.Close()
                                                               End Sub)
                                             Else
                                                 Press(w, "Yes")
                                             End If
                                         End Sub, Sub() Click(f.Button38))
                    End Sub
        apply(False, 10)
        ' The whole tank at 10 % raises the first plate's highest loss by 10.
        Assert.Equal(before + 10, Defects(TankData.Tank.Row(0).Plates(0)).Max(Function(d) d.Loss))
        ' After the whole tank at 10, the first plate alone at 20 ends 20 above its original losses.
        apply(True, 20)
        Assert.Equal(before + 20, Defects(TankData.Tank.Row(0).Plates(0)).Max(Function(d) d.Loss))
        ' The whole tank then at 15 lifts that plate by 5 as well; the plate alone at 15 after
        ' that brings it back to 15 above its original losses.
        apply(False, 15)
        apply(True, 15)
        Assert.Equal(before + 15, Defects(TankData.Tank.Row(0).Plates(0)).Max(Function(d) d.Loss))
        ' One plate's bottom surface set to 20, then to 30: the second apply adds only the 10 between.
        Dim bottom = Function() Defects(TankData.Tank.Row(1).Plates(0)).Where(Function(d) d.TopOrBottom = 0).Max(Function(d) d.Loss)
        Dim first = 0
        TestUi.Answering(Sub(w)
                             If TypeOf w Is Form3 Then
                                 Dim m = CType(w, Form3)
                                 m.RadioButton2.Checked = True
                                 m.ComboBox1.SelectedIndex = 1
                                 m.ComboBox4.SelectedIndex = 2
                                 ' Set to 2, then to 0, so a change to index 0 is raised even if
                                 ' the box already showed it.
                                 m.ComboBox4.SelectedIndex = 0
                                 m.TrackBar6.Value = 20
                                 w.BeginInvoke(Sub()
                                                   m.Button2.PerformClick()
                                                   ' Read between the two clicks, in the same dialog,
                                                   ' so the second click's effect is measured from the
                                                   ' first's.
                                                   first = bottom()
                                                   m.TrackBar6.Value = 30
                                                   m.Button2.PerformClick()
                                                   w.Close()
                                               End Sub)
                             Else
                                 Press(w, "Yes")
                             End If
                         End Sub, Sub() Click(f.Button38))
        Assert.Equal(first + 10, bottom())
    End Sub

    <Fact>
    Public Sub AnnularConditionSetsTheChosenAnnularsCondition()
        LoadDemo(True)
        ' AnnularNumber counts from 1, so annular 2's condition is Condition(1).
        Form1.AnnularNumber = 2
        f.MenuItem27.PerformClick()
        Dim form = Application.OpenForms.OfType(Of Annular_Condition).Single()
        ' The condition form keeps its slider and button Protected, so both are reached by
        ' reflection.
        CType(form.GetType().GetProperty("TrackBar1", Flags).GetValue(form), TrackBar).Value = 65
        CType(form.GetType().GetProperty("Button1", Flags).GetValue(form), Button).PerformClick()
        Assert.Equal(65, TankData.Tank.Annular.Condition(1))
    End Sub


    <Fact>
    Public Sub LayoutToolMovesTheDraggedPlate()
        OpenEditData()
        ' Button41 opens the layout tool; Answering with no answer closes any window it opens.
        TestUi.Answering(Nothing, Sub() Click(f.Button41))
        Dim r = GraphicsData.LayoutTank.Row(1).PlateArr(1).PlateRect
        ' The drag moves 40 right and 20 down, so the offsets are in the ratio 2; 1.9 to 2.1
        ' leaves room for scaling and rounding.
        Drag(f.LayoutPic, r.X + r.Width / 2, r.Y + r.Height / 2, r.X + r.Width / 2 + 40, r.Y + r.Height / 2 + 20)
        Dim moved = TankData.Tank.Row(1).Plates(1)
        Assert.True(moved.OffsetX > 0 AndAlso moved.OffsetY > 0)
        Assert.InRange(moved.OffsetX / moved.OffsetY, 1.9, 2.1)
    End Sub

    <Fact>
    Public Sub SnapToStoresThePlateAndEdgesTheLayoutSnapsTo()
        OpenEditData()
        Click(f.Button41)
        ' Button64 turns on snapping; the mouse-up on the second row's second plate opens SnapTo,
        ' and Bottom is chosen, so both stored indexes are 1 and SnapTo_top is off.
        Click(f.Button64)
        Dim r = GraphicsData.LayoutTank.Row(1).PlateArr(1).PlateRect
        TestUi.Answering(Sub(w)
                             Dim s = CType(w, SnapTo)
                             s.Controls.OfType(Of RadioButton).First(Function(b) b.Text = "Bottom").PerformClick()
                             s.OKButton.PerformClick()
                         End Sub, Sub() Raise(f.LayoutPic, "OnMouseUp", Mouse(r.X + r.Width / 2, r.Y + r.Height / 2)))
        Assert.Equal(1, Common.CommonAtt.LayoutRow_SnapTo)
        Assert.Equal(1, Common.CommonAtt.LayoutPlate_SnapTo)
        Assert.False(Common.CommonAtt.SnapTo_top)
    End Sub

    ' ---------------------------------------------------------------- Comparison

    <Fact>
    Public Sub ComparisonLoadsASecondTankBesideTheFirstAndOpensItsPlates()
        LoadDemo()
        f.TabControl1.SelectTab("Tank_Comparison")
        ' The demo tank file lies in a Demo folder beside the program's assembly; DialogForm is
        ' the file dialog's window type, and any other window gets No, else OK.
        Dim demo = Path.Combine(Path.GetDirectoryName(GetType(Form1).Assembly.Location), "Demo", "Demo.tkf")
        TestUi.Answering(Sub(w)
                             If w.GetType().Name = "DialogForm" Then
                                 TestUi.AnswerFileDialog(w, demo)
                             Else
                                 Press(w, "No", "OK")
                             End If
                         End Sub, Sub() Click(f.Button20))
        Assert.True(Common.CommonAtt.ComparisonLoaded)
        Assert.Equal("Demo", TankData.SecTank.TankID)
        Assert.True(BandPixels(f.PictureBox14.Image) > 0)
        ' The second row's third plate on the comparison map; the move finds it and the click
        ' opens it on Plate Comparison.
        Dim r = GraphicsData.ComparasonTankPRI.Row(1).PlateArr(2).PlateRect
        Raise(f.PictureBox14, "OnMouseMove", Mouse(r.X + r.Width / 2, r.Y + r.Height / 2, MouseButtons.None))
        Click(f.PictureBox14)
        Assert.Equal("Plate Comparison", f.TabControl1.SelectedTab.Text)
        Assert.True(BandPixels(f.PictureBox16.Image) > 0)
    End Sub

    ' ---------------------------------------------------------------- Customisation

    <Fact>
    Public Sub CustomisationShapesAreAddedToTheTankAndSavedWithIt()
        LoadDemo()
        f.TabControl1.SelectTab("Tank_Customisation")
        Dim before = TankData.Tank.shapes.Shapes.Length
        ' Each button chooses a shape tool and each drag from (200, 200) to (400, 300) places one,
        ' so the new shapes follow the buttons' order.
        For Each b In {f.Button32, f.Button33, f.Button35, f.Button37}
            Click(b)
            Drag(f.PictureBox17, 200, 200, 400, 300)
        Next
        Assert.Equal({"Line", "Square", "circle", "manway"}, TankData.Tank.shapes.Shapes.Skip(before).Select(Function(s) s.Type).ToArray())
        Dim line = TankData.Tank.shapes.Shapes(before)
        Assert.Equal({200, 200, 400, 300}, {line.StartPointX, line.StartPointY, line.EndPointX, line.EndPointY})
        ' A BinaryFormatter round trip shows the shape list, new shapes included, can be
        ' serialized as the tank is saved.
        Using m As New MemoryStream
            Dim fmt As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
            fmt.Serialize(m, TankData.Tank.shapes)
            m.Position = 0
            Assert.Equal("manway", CType(fmt.Deserialize(m), DataStruct.ShapeList).Shapes.Last().Type)
        End Using
        ' A square placed on its own, picked and given a new height in the box takes that height.
        Click(f.Button33)
        ' Two zero-length drags at one point: the first places the square, the second picks it.
        Drag(f.PictureBox17, 600, 150, 600, 150)
        Drag(f.PictureBox17, 600, 150, 600, 150)
        f.TextBox17.Text = "500"
        Assert.Equal(500.0, TankData.Tank.shapes.Shapes.Last().Height)
        ' In inches, a new square's size typed before it is placed is held in millimetres.
        f.SetImperial()
        Try
            Click(f.Button33)
            f.TextBox17.Text = "20"
            f.TextBox18.Text = "10"
            Drag(f.PictureBox17, 600, 400, 600, 400)
            Assert.Equal({508.0, 254.0}, {TankData.Tank.shapes.Shapes.Last().Height, TankData.Tank.shapes.Shapes.Last().Width}.Select(Function(v) Math.Round(v, 1)))
        Finally
            f.SetMetric()
        End Try
    End Sub

    <Fact>
    Public Sub NorthDirectionSliderTurnsTheNorthMarker()
        LoadDemo()
        Slide(f.TrackBar19, 90)
        Assert.Equal(90.0, TankData.North.Angle)
        ' The stored angle and the label differ: 90 on the slider is stored as 90 and shown as 270
        ' degrees.
        Assert.Equal("North Direction: 270 degrees", f.Label140.Text)
    End Sub

    <Fact>
    Public Sub ClickingTheTankDetailsStretchesTheLogoBackOut()
        LoadDemo()
        ' After the load the logo box is collapsed to 0; the click on the tank details stretches
        ' it down to Button1's top.
        Assert.Equal(0, f.PictureBox7.Height)
        Click(f.Label1)
        Assert.Equal(f.Button1.Top, f.PictureBox7.Height)
    End Sub

    ' ---------------------------------------------------------------- Weld Inspection

    <Fact>
    Public Sub VacuumBoxAlongAPlateSideIsStoredWithItsCaption()
        LoadDemo(True)
        f.TabControl1.SelectTab("Weld_Inspection")
        Dim pr = GraphicsData.VacTank.Row(1).PlateArr(2).PlateRect
        ' Set to 0 first, so WaitUntil can tell when the worker thread has found the plate under
        ' the mouse.
        Common.CommonAtt.VacRow = 0
        Raise(f.PictureBox11, "OnMouseMove", Mouse(pr.X + pr.Width / 2, pr.Y + pr.Height / 2, MouseButtons.None))
        ' The plate under the mouse is found on a thread the move starts.
        WaitUntil(Function() Common.CommonAtt.VacRow > 0)
        Raise(f.PictureBox11, "OnDoubleClick", EventArgs.Empty)
        Dim d = SinglePlateStruct.PlateCoor.PlateDimens
        TestUi.Answering(Sub(w)
                             CType(w, VacCaption).TextBox3.Text = "Vacuum box: tight"
                             CType(w, VacCaption).Button1.PerformClick()
                         End Sub, Sub() Drag(f.PictureBox11, d.X + d.Width * 0.2, d.Y - 10, d.X + d.Width * 0.6, d.Y - 10))
        Dim box = TankData.Tank.Row(1).Plates(2).Vacuum.Last()
        Assert.Equal(1, box.Side)
        Assert.Equal("Vacuum box: tight", box.Caption)
        Assert.True(box.X2 > box.X1)
        ' Button58 turns off ShowVacPlate.
        Click(f.Button58)
        Assert.False(Common.CommonAtt.ShowVacPlate)
    End Sub

    <Fact>
    Public Sub MpiAroundTheShellIsStoredFromItsStartAndEndAngles()
        LoadDemo(True)
        f.TabControl1.SelectTab("Weld_Inspection")
        Application.DoEvents()
        ' The ring's centre in PictureBox11's pixels: the scaled annular offset plus the vacuum
        ' view's centre, less the box's position.
        Dim ox = Common.CommonAtt.XAnnularOffset * Common.CommonAtt.Scale + Vacuum.CentreX - f.PictureBox11.Left
        Dim oy = Common.CommonAtt.YAnnularOffset * Common.CommonAtt.Scale + Vacuum.CentreY - f.PictureBox11.Top
        ' 12 pixels beyond the inner radius, so both drag points lie on the shell.
        Dim rad = TankData.Tank.Annular.InnerDiameter * Vacuum.Scale / 2 + 12
        Dim shown As String = Nothing
        TestUi.Answering(Sub(w)
                             shown = CType(w, MPIForm).Label3.Text
                             CType(w, MPIForm).TextBox3.Text = "MPI ok"
                             CType(w, MPIForm).Button1.PerformClick()
                         End Sub, Sub() Drag(f.PictureBox11, ox + rad, oy, ox, oy + rad))
        Dim mpi = TankData.Tank.Annular.MPI.Last()
        Assert.Equal({90.0, 180.0, 90.0}, {mpi.StartAngle, mpi.EndAngle, mpi.SweepAngle})
        Assert.Equal("MPI ok", mpi.Comment)
        Assert.Equal(New MPIForm().CalculateDistance_String(90), shown)
        ' Typed angles that wrap through 0 show the distance of the sweep OK stores: 350 to 20 is 30.
        Dim typed As New MPIForm()
        typed.TextBox1.Text = "350" : typed.TextBox2.Text = "20"
        ' KeyUp in the end box recomputes the shown distance; 350 to 20 passes through 0, so the
        ' sweep is 360 − 350 + 20 = 30.
        GetType(Control).GetMethod("OnKeyUp", Flags).Invoke(typed.TextBox2, {New KeyEventArgs(Keys.D0)})
        Assert.Equal(typed.CalculateDistance_String(30), typed.Label3.Text)
    End Sub

    ' ---------------------------------------------------------------- Patch plates

    <Fact>
    Public Sub PatchPlateIsAddedRotatedCopiedListedAndDeleted()
        LoadDemo(True)
        OpenPlate(2, 3)
        Dim patches = Function() TankData.Tank.Row(1).Plates(2).PatchPlate
        Dim d = SinglePlateStruct.PlateCoor.PlateDimens
        Click(f.Button40)
        ' The drag covers 30 % to 50 % of the plate's width and 30 % to 60 % of its height, which
        ' the test expects as a patch about 800 wide.
        Drag(f.PictureBox3, d.X + d.Width * 0.3, d.Y + d.Height * 0.3, d.X + d.Width * 0.5, d.Y + d.Height * 0.6)
        Dim added = patches().Last()
        Assert.InRange(added.Width, 790, 810)
        ' A zero-length drag at a point inside the new patch picks it for the rotate, copy and
        ' delete menus.
        Drag(f.PictureBox3, d.X + d.Width * 0.4, d.Y + d.Height * 0.45, d.X + d.Width * 0.4, d.Y + d.Height * 0.45)
        TestUi.Answering(Sub(w)
                             Dim t = CType(w.GetType().GetProperty("TrackBar1", Flags).GetValue(w), TrackBar)
                             t.Value = 30
                             Raise(t, "OnScroll", EventArgs.Empty)
                             w.Close()
                         End Sub, Sub() f.MenuItem39.PerformClick())
        Assert.Equal(30, patches().Last().Rotaton)
        ' MenuItem107 copies the picked patch.
        f.MenuItem107.PerformClick()
        Assert.Equal(3, patches().Length)
        ' Button43 shows the patch list grid, and its second click hides it again.
        Click(f.Button43)
        Assert.Equal(2, CType(f.DataGrid2.DataSource, DataTable).Rows.Count)
        Click(f.Button43)
        ' With a report logo set, the list prints without asking for one.
        TankData.Tank.ReportLogo = New Bitmap(20, 10)
        Dim preview As System.Drawing.Printing.PrintDocument = Nothing
        TestUi.Answering(Sub(w)
                             preview = CType(w, PrintPreviewDialog).Document
                             w.Close()
                         End Sub, Sub() Click(f.Button44))
        Dim pages As New System.Drawing.Printing.PreviewPrintController
        preview.PrintController = pages
        preview.Print()
        Assert.Equal("Patch Plate List", preview.DocumentName)
        ' The floor plates' patches, then a page for the annular plates'.
        Assert.Equal(2, pages.GetPreviewPageInfo().Length)
        Drag(f.PictureBox3, d.X + d.Width * 0.4, d.Y + d.Height * 0.45, d.X + d.Width * 0.4, d.Y + d.Height * 0.45)
        ' The patch picked again at the same point, and MenuItem38 deletes it.
        f.MenuItem38.PerformClick()
        Assert.Equal(2, patches().Length)
    End Sub

    ' ---------------------------------------------------------------- Numbering and units

    <Fact>
    Public Sub PlateNumbersCountRowByRowAndRasterNumbersTurnEveryOtherRow()
        LoadDemo()
        ' The first plate of row 2; with row 1 holding 2 plates, counting row by row makes it
        ' plate 3.
        Common.CommonAtt.CurrRow = 2
        Common.CommonAtt.CurrPlate = 1
        f.RadioButton2.Checked = True
        Assert.Equal("3", f.ComboBox15.Text)
        f.RadioButton33.Checked = True
        ' In raster numbering row 2 runs backwards, so its first plate takes the row's last
        ' number: 2 + 3 = 5.
        Assert.Equal("5", f.ComboBox15.Text)
    End Sub

    <Fact>
    Public Sub ImperialShowsLengthsInInchesAndMetricBringsThemBack()
        LoadDemo()
        Dim mm = f.TextBox2.Text
        f.ImperialToolStripMenuItem.PerformClick()
        Assert.Equal("in", Common.CommonAtt.UnitTxt)
        ' 25.4 mm to the inch, rounded to three places: 1000 mm shows as 39.37.
        Assert.Equal(Math.Round(CDbl(mm) / 25.4, 3), CDbl(f.TextBox2.Text))
        ' Choosing imperial again leaves the inch values as they are.
        f.ImperialToolStripMenuItem.PerformClick()
        Assert.Equal(Math.Round(CDbl(mm) / 25.4, 3), CDbl(f.TextBox2.Text))
        f.MillimetersToolStripMenuItem.PerformClick()
        ' Metric brings back exactly the text shown before, not a rounded round trip.
        Assert.Equal(mm, f.TextBox2.Text)
    End Sub
End Class
