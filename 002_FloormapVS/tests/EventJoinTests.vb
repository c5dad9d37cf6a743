' Tests that each build a fresh Form1, fire one menu item, button or control event, and check the
' shared state the handler leaves in Common.CommonAtt, TankData or the form's own private fields.
' NewForm replaces the shared Forms.FormParent and creates the window handles without showing the
' form. Controls whose events cannot be fired by PerformClick are driven through Raise, which
' calls the protected On... method by reflection. Windows a job opens are answered through
' TestUi.Answering, and Titles collects their titles. Tests that need a tank run inside
' WithOnePlateTank, which swaps TankData.Tank for one plate and puts the previous tank back
' afterwards.
Imports System.Reflection
Imports System.Runtime.CompilerServices

''' <summary>
''' Form1's menus, buttons and events reach the code that does their work: each job is fired once
''' from its control (PerformClick or the control's own event) on a fresh, unshown Form1. Heavy jobs
''' (imports, loading, printing) are only followed to the first window they open.
''' </summary>
Public Class EventJoinTests
    ''' <summary>
    ''' Non-public members are included so that Raise reaches protected On... methods, Field reaches
    ''' private form fields, and GetProperty reaches the designer's control members.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    ''' <summary>
    ''' Each call replaces Forms.FormParent, so handler code that reaches the form through that
    ''' shared member sees this instance; the form is never shown.
    ''' </summary>
    Private Shared Function NewForm() As Form1
        Forms.FormParent = New Form1
        ' Tab changes are raised once the tab control has its window, and work handed to the form's
        ' thread (Invoke) runs once the form has its own.
        Dim Handle = Forms.FormParent.TabControl1.Handle
        ' Reading Handle forces creation of the form's window without making it visible; the value
        ' itself is not used.
        Dim FormHandle = Forms.FormParent.Handle
        Return Forms.FormParent
    End Function

    ''' <summary>
    ''' Raises a control's event as the control itself does, through its protected On... method.
    ''' </summary>
    Private Shared Sub Raise(c As Control, method As String, e As EventArgs)
        ' GetMethod matches on the exact runtime type of e, so a MouseEventArgs selects
        ' OnMouseDown(MouseEventArgs) and EventArgs.Empty selects OnClick(EventArgs); if no
        ' overload matches, GetMethod returns Nothing and the call fails with
        ' NullReferenceException.
        c.GetType().GetMethod(method, Flags, Nothing, {e.GetType()}, Nothing).Invoke(c, {e})
    End Sub

    ''' <summary>
    ''' The field is looked up on Form1's type and is then read or written with GetValue or SetValue
    ''' on the form instance; GetField returns Nothing for a misspelt name.
    ''' </summary>
    Private Shared Function Field(f As Form1, name As String) As FieldInfo
        Return GetType(Form1).GetField(name, Flags)
    End Function

    ''' <summary>
    ''' A tank of one 2000 x 1000 mm plate, standing in for a loaded tank while work runs.
    ''' </summary>
    Private Shared Sub WithOnePlateTank(work As Action)
        ' The previous tank is put back in Finally, so a failing assertion inside work still
        ' leaves later tests with the tank they had.
        Dim saved = TankData.Tank
        Try
            TankData.Tank = New DataStruct.Tank
            ' An upper bound of 0 gives exactly one row holding exactly one plate, both at index
            ' 0.
            ReDim TankData.Tank.Row(0)
            ReDim TankData.Tank.Row(0).Plates(0)
            With TankData.Tank.Row(0).Plates(0)
                .PlateOrientation = "V"
                .TankDatum = "TL"
                .PlateLength = 2000
                .PlateWidth = 1000
            End With
            work()
        Finally
            TankData.Tank = saved
        End Try
    End Sub

    Private Shared Function Titles(item As ToolStripItem) As List(Of String)
        ' The answer closes every window handed to it, so only the titles of the windows the click
        ' opened are returned, in the order Answering records them.
        Return TestUi.Answering(Sub(w) w.Close(), Sub() item.PerformClick())
    End Function

    ''' <summary>
    ''' Answers the save question with Cancel while a tank counts as loaded.
    ''' </summary>
    Private Shared Function CancelSaveQuestion(item As ToolStripItem) As List(Of String)
        ' With LoadFlag set, the job treats a tank as loaded and asks whether to save it first;
        ' Finally clears the flag again even if the click throws.
        Common.CommonAtt.LoadFlag = True
        ' No load has succeeded on this form (an earlier test's may have).
        Common.CommonAtt.Success = False
        Try
            ' First throws if the save window has no Cancel button, which fails the test instead
            ' of leaving the window open.
            Return TestUi.Answering(Sub(w) w.Controls.OfType(Of Button)().First(Function(b) b.Text = "Cancel").PerformClick(), Sub() item.PerformClick())
        Finally
            Common.CommonAtt.LoadFlag = False
        End Try
    End Function

    <Fact>
    Public Sub SectionButtonsOpenTheirGroups()
        Dim f = NewForm()
        For Each b In {f.Button1, f.Button2, f.Button3, f.Button5, f.Button6, f.Button7, f.Button11, f.Button12}
            ' The sections are offered once a tank (or comparison) is loaded.
            b.Enabled = True
            ' The handler marks the clicked section button with the selected colour before
            ' scrolling to its group.
            Raise(b, "OnClick", EventArgs.Empty)
            Assert.Equal(Common.CommonAtt.Colour_SelectedButtonColour, b.BackColor)
            Dim t = Diagnostics.Stopwatch.StartNew()
            ' Waits up to 10 seconds for the form's scroll to end, pumping messages with DoEvents
            ' so the scroll can progress; the next button is clicked only afterwards, and the
            ' deadline stops a stuck scroll from hanging the run.
            Do While CBool(Field(f, "ScrollInProgress").GetValue(f)) AndAlso t.ElapsedMilliseconds < 10000
                Application.DoEvents()
            Loop
        Next
    End Sub

    <Fact>
    Public Sub FileMenuOffersPrintCurrentPlateOnThePlateViewOnly()
        Dim f = NewForm()
        ' Index 1 is selected before the menu opens and index 0 afterwards without reopening it,
        ' so the item's enabled state must follow both the menu opening and the tab change itself.
        f.TabControl1.SelectedIndex = 1
        f.FileToolStripMenuItem.PerformClick()
        Assert.True(f.PrintCurrentPlateToolStripMenuItem.Enabled)
        f.TabControl1.SelectedIndex = 0
        Assert.False(f.PrintCurrentPlateToolStripMenuItem.Enabled)
    End Sub

    <Fact>
    Public Sub ReadOnlyVersionHidesImportAndCreateOnTheMenuStrip()
        ' FULL_VERSION is expected to be False here; ImportTests sets it True and puts it back to
        ' False when it is disposed.
        Dim f = NewForm()
        f.FileToolStripMenuItem.PerformClick()
        Assert.False(f.ImportToolStripMenuItem.Available)
        Assert.False(f.CreateNewTankToolStripMenuItem.Available)
        Assert.True(f.LoadTankToolStripMenuItem.Available)
    End Sub

    ''' <summary>
    ''' Each row names a Form1 member holding a ToolStripItem and the title of the first window its
    ''' click opens.
    ''' </summary>
    <Theory>
    <InlineData("Floormap3DDataToolStripMenuItem", "Open")>
    <InlineData("AdditionalFloormap3DDataToolStripMenuItem", "Open")>
    <InlineData("RecoverImportedFloormap3DDataToolStripMenuItem", "Import options")>
    <InlineData("FloormapVSDataToolStripMenuItem", "Import options")>
    <InlineData("AdditionalFloormapVSDataToolStripMenuItem", "Additional Import")>
    <InlineData("Floormap2000DataToolStripMenuItem", "Import options")>
    <InlineData("LoadTankToolStripMenuItem", "Open")>
    <InlineData("SaveToolStripMenuItem", "Northwind Inspection Mapping System")>
    <InlineData("PrintReportToolStripMenuItem", "Print Report")>
    Public Sub MenuItemOpensTheFirstWindowOfItsJob(item As String, firstWindow As String)
        Dim f = NewForm()
        ' Designer controls declared WithEvents are properties in Visual Basic, hence GetProperty;
        ' if no window opens, FirstOrDefault gives Nothing and the comparison fails.
        Dim seen = Titles(CType(GetType(Form1).GetProperty(item, Flags).GetValue(f), ToolStripItem))
        Assert.Equal(firstWindow, seen.FirstOrDefault())
    End Sub

    <Fact>
    Public Sub FloormapThreeDImportsAskForAnInspectionFile()
        Dim f = NewForm()
        Titles(f.AdditionalFloormap3DDataToolStripMenuItem)
        ' The filter is set before the dialog is shown, so it can still be read after Titles has
        ' closed the dialog.
        Assert.Contains("fm3insp", f.OpenFileDialog1.Filter)
    End Sub

    <Fact>
    Public Sub ExitAsksToSaveTheLoadedTankAndCancelKeepsRunning()
        Dim f = NewForm()
        ' Cancel on the save question ends the job, so no other window follows it.
        Assert.Equal({"Save Settings"}, CancelSaveQuestion(f.ExitToolStripMenuItem))
    End Sub

    <Fact>
    Public Sub LoadDemoTankAsksToSaveTheLoadedTankFirst()
        Dim f = NewForm()
        Assert.Equal({"Save Settings"}, CancelSaveQuestion(f.LoadTestExampleToolStripMenuItem))
    End Sub

    <Fact>
    Public Sub OpenWizardShowsTheWizard()
        Dim f = NewForm()
        f.OpenWizardToolStripMenuItem.PerformClick()
        ' PerformClick returns while the wizard is still open, so the wizard is found among
        ' Application.OpenForms and is closed here so it does not outlive the test.
        Dim wizards = Application.OpenForms.OfType(Of Wizard)().ToList()
        Assert.NotEmpty(wizards)
        wizards.ForEach(Sub(w) w.Close())
    End Sub

    <Fact>
    Public Sub NominalPlateThicknessStoresTheEnteredThicknesses()
        Dim f = NewForm()
        ' Fills the thickness dialog's two boxes with 8 and 10 and confirms with Button1; the two
        ' values are then expected as the plate and annular thickness.
        TestUi.Answering(Sub(w)
                             Dim d = DirectCast(w, Thickness_set)
                             d.TextBox1.Text = "8"
                             d.TextBox2.Text = "10"
                             d.Button1.PerformClick()
                         End Sub, Sub() f.NominalPlateThicknessToolStripMenuItem.PerformClick())
        Assert.Equal(8.0, TankData.Thick.Thickness)
        Assert.Equal(10.0, TankData.Thick.Annular_Thickness)
    End Sub

    <Fact>
    Public Sub MetricMenuSwitchesBackFromImperial()
        Dim f = NewForm()
        ' Imperial is chosen first so that the metric click is a real change of units rather than
        ' a repeat of the current setting.
        f.ImperialToolStripMenuItem.PerformClick()
        Assert.Equal("in", Common.CommonAtt.UnitTxt)
        f.MillimetersToolStripMenuItem.PerformClick()
        Assert.Equal(Common.Unit.Metric, Common.CommonAtt.CurrentUnits)
        Assert.Equal("mm", Common.CommonAtt.UnitTxt)
        Assert.True(f.MillimetersToolStripMenuItem.Checked)
        Assert.False(f.ImperialToolStripMenuItem.Checked)
    End Sub

    <Fact>
    Public Sub FilterMenuTogglesTheImportFilter()
        Dim f = NewForm()
        ' The first click turns the filter on and the second turns it off again; MenuItem50's
        ' check mark is expected to follow the same flag.
        f.FilterToolStripMenuItem.PerformClick()
        Assert.True(Common.CommonAtt.FilterOn)
        Assert.True(f.FilterToolStripMenuItem.Checked)
        f.FilterToolStripMenuItem.PerformClick()
        Assert.False(Common.CommonAtt.FilterOn)
        Assert.False(f.MenuItem50.Checked)
    End Sub

    <Fact>
    Public Sub AboutShowsTheSplashAsAboutBox()
        Dim f = NewForm()
        Dim shown As Form = Nothing
        ' Keeps the window that was opened so its type can be checked after it has been closed.
        TestUi.Answering(Sub(w)
                             shown = w
                             w.Close()
                         End Sub, Sub() f.AboutToolStripMenuItem.PerformClick())
        Assert.IsType(Of Splash)(shown)
        Assert.True(Common.CommonAtt.AboutSplash)
    End Sub

    <Fact>
    Public Sub DocumentationSaysWhenNoViewerOpensTheManual()
        ' This machine has no PDF viewer, so the program's own message appears.
        Dim f = NewForm()
        Assert.Equal({"Documentation Error"}, Titles(f.FloormapDocumentationToolStripMenuItem))
    End Sub

    <Fact>
    Public Sub VisitWebsiteStartsTheBrowser()
        Dim f = NewForm()
        Dim item = f.VisitMilabexUKLTDWebsiteVisitMilabexUKLTDWebsiteToolStripMenuItem
        ' PATH is saved here and restored in Finally, because the test changes it for the whole
        ' process.
        Dim path = Environment.GetEnvironmentVariable("PATH")
        Try
            ' With PATH pointing nowhere, starting the browser fails, and the failure is reported
            ' under the same title as the documentation error.
            Environment.SetEnvironmentVariable("PATH", "/nonexistent")
            Assert.Equal({"Documentation Error"}, Titles(item))
            ' Putting the repository's browser folder in front of the old PATH lets the start
            ' succeed, so no window opens at all.
            Environment.SetEnvironmentVariable("PATH", BrowserStandIn() & IO.Path.PathSeparator & path)
            Assert.Empty(Titles(item))
        Finally
            Environment.SetEnvironmentVariable("PATH", path)
        End Try
    End Sub

    ''' <summary>
    ''' The browser stand-in folder of the repository (stubs/iexplore).
    ''' </summary>
    Private Shared Function BrowserStandIn(<CallerFilePath> Optional source As String = "") As String
        ' CallerFilePath fills source with this source file's path at compile time, so the folder
        ' is found two levels up from the tests folder rather than from the test host's working
        ' folder.
        Return IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(source), "../../stubs/iexplore"))
    End Function

    <Fact>
    Public Sub IdentifyTopAndBottomFromTheTankPlateAndEditMenus()
        Dim f = NewForm()
        ' Row 0 and plate 0 select the only plate that WithOnePlateTank creates.
        Form1.EditRow = 0
        Form1.EditPlate = 0
        WithOnePlateTank(Sub()
                             ' For each of the three identify items, MenuItem77 first resets the
                             ' surface to Both, so each item must itself switch to
                             ' IdentifyTopBottom; whichever item is clicked, all three are checked
                             ' together.
                             For Each item In {f.MenuItem95, f.MenuItem96, f.MenuItem97}
                                 f.MenuItem77.PerformClick()
                                 Assert.Equal(Common.SurfaceType.Both, Common.CommonAtt.CurrentSurface_3D)
                                 item.PerformClick()
                                 Assert.Equal(Common.SurfaceType.IdentifyTopBottom, Common.CommonAtt.CurrentSurface_3D)
                                 Assert.True(f.MenuItem95.Checked AndAlso f.MenuItem96.Checked AndAlso f.MenuItem97.Checked)
                             Next
                         End Sub)
    End Sub

    <Fact>
    Public Sub PlateComparisonMenuShowsTheChosenSurfaceOnBothPlates()
        Dim f = NewForm()
        ' The comparison tank is saved here and put back after the work.
        Dim saved = TankData.SecTank
        WithOnePlateTank(Sub()
                             ' The same plate compared with itself.
                             TankData.SecTank = TankData.Tank
                             Common.CommonAtt.PriCurrRow = 1
                             Common.CommonAtt.PriCurrPlate = 1
                             Common.CommonAtt.SecCurrRow = 1
                             Common.CommonAtt.SecCurrPlate = 1
                             f.ShowBottomToolStripMenuItem.PerformClick()
                             Assert.Equal(Common.SurfaceType.Bottom, Common.CommonAtt.CurrentSurface_3D)
                             ' Both picture boxes must have a background image, which shows the
                             ' surface change redrew both plates of the comparison.
                             Assert.NotNull(f.PictureBox15.BackgroundImage)
                             Assert.NotNull(f.PictureBox16.BackgroundImage)
                             f.ShowTopToolStripMenuItem.PerformClick()
                             Assert.Equal(Common.SurfaceType.Top, Common.CommonAtt.CurrentSurface_3D)
                             f.IdentifyTopAndBottomToolStripMenuItem.PerformClick()
                             Assert.Equal(Common.SurfaceType.IdentifyTopBottom, Common.CommonAtt.CurrentSurface_3D)
                             f.ShowTopAndBottomToolStripMenuItem.PerformClick()
                             Assert.Equal(Common.SurfaceType.Both, Common.CommonAtt.CurrentSurface_3D)
                         End Sub)
        TankData.SecTank = saved
    End Sub

    <Fact>
    Public Sub EnhancedDiscontinuitiesOnTheTankComparison()
        Dim f = NewForm()
        ' ShowBloatedDefects is cleared before the radio button is checked, so a True result can
        ' only come from the button's change handler.
        f.TabControl1.SelectTab("Tank_Comparison")
        Common.CommonAtt.ShowBloatedDefects = False
        f.RadioButton37.Checked = True
        Assert.True(Common.CommonAtt.ShowBloatedDefects)
    End Sub

    <Fact>
    Public Sub EnhancedSizeSliderSetsTheSize()
        Dim f = NewForm()
        ' Setting Value raises ValueChanged but not Scroll, so OnScroll is raised by hand to run
        ' the handler.
        f.TrackBar23.Value = 15
        Raise(f.TrackBar23, "OnScroll", EventArgs.Empty)
        Assert.Equal(15, Common.CommonAtt.BloatedDefectSize)
        Assert.Equal("Setting: 15", f.Label183.Text)
    End Sub

    <Fact>
    Public Sub UTVerificationMenusValidateCommentAndDelete()
        Dim f = NewForm()
        Dim saved = TankData.Tank
        Try
            TankData.Tank = New DataStruct.Tank
            ReDim TankData.Tank.Row(0)
            ReDim TankData.Tank.Row(0).Plates(0)
            ' Two entries are made and entry 1 is worked on, matching SelectedUTProveupID; after
            ' the delete exactly one entry is left.
            ReDim TankData.Tank.Row(0).Plates(0).UTProveUp(1)
            TankData.Tank.Row(0).Plates(0).UTProveUp(1).Rect = New Drawing.RectangleF(100, 200, 50, 40)
            SinglePlateStruct.EditPlate.Row = 0
            SinglePlateStruct.EditPlate.Plate = 0
            Common.CommonAtt.DrawAnnularPlate = False
            ' The area a right click on the edit view picked.
            Field(f, "SelectedUTProveupID").SetValue(f, 1)

            ' The first click validates the selected area; the second click is made with the item
            ' already checked, and that turns validation off again.
            f.MenuItem92.PerformClick()
            Assert.Equal(DataStruct.Validation.Validated, TankData.Tank.Row(0).Plates(0).UTProveUp(1).Validate)
            f.MenuItem92.Checked = True
            f.MenuItem92.PerformClick()
            Assert.Equal(DataStruct.Validation.UnValidated, TankData.Tank.Row(0).Plates(0).UTProveUp(1).Validate)

            ' Types a comment into the EditSurface dialog and confirms it with Button2; the text
            ' is then expected on the selected area.
            TestUi.Answering(Sub(w)
                                 Dim d = DirectCast(w, EditSurface)
                                 d.TextBox1.Text = "Confirmed by UT"
                                 d.Button2.PerformClick()
                             End Sub, Sub() f.MenuItem94.PerformClick())
            Assert.Equal("Confirmed by UT", TankData.Tank.Row(0).Plates(0).UTProveUp(1).Comment)

            ' Deleting removes the selected entry from the plate's list, so the two-entry list
            ' shrinks to one.
            f.MenuItem89.PerformClick()
            Assert.Single(TankData.Tank.Row(0).Plates(0).UTProveUp)
        Finally
            TankData.Tank = saved
        End Try
    End Sub

    <Fact>
    Public Sub TankViewPanStartsOnALeftPress()
        Dim f = NewForm()
        ' A single left press at (40, 30) with no wheel movement; the pan flag is a private field,
        ' so it is read through Field.
        Raise(f.PictureBox1, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 40, 30, 0))
        Assert.Equal(Cursors.Hand, f.PictureBox1.Cursor)
        Assert.True(CBool(Field(f, "Pic1MouseDown").GetValue(f)))
        Raise(f.PictureBox1, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 40, 30, 0))
        Assert.False(CBool(Field(f, "Pic1MouseDown").GetValue(f)))
    End Sub

    <Fact>
    Public Sub NumberingOptionsSetTheTankNumbering()
        Dim f = NewForm()
        WithOnePlateTank(Sub()
                             ' Each Checked change runs a handler: RadioButton33 turns raster text
                             ' on and numbering off, RadioButton1 turns numbering on, and
                             ' RadioButton2 turns both off.
                             f.RadioButton33.Checked = True
                             Assert.True(TankData.Tank.RowPlateRasterText)
                             Assert.False(TankData.Tank.RowPlateNumbering)
                             f.RadioButton1.Checked = True
                             Assert.True(TankData.Tank.RowPlateNumbering)
                             f.RadioButton2.Checked = True
                             Assert.False(TankData.Tank.RowPlateNumbering)
                             Assert.False(TankData.Tank.RowPlateRasterText)
                         End Sub)
    End Sub

    <Fact>
    Public Sub CorrosionAreaMenuStartsAPolygon()
        Dim f = NewForm()
        Common.CommonAtt.NewPolygon = False
        ' Starting a corrosion area arms a new polygon, enables MenuItem71, shows a cross cursor
        ' on the plate picture and hides MenuItem14.
        f.MenuItem64.PerformClick()
        Assert.True(Common.CommonAtt.NewPolygon)
        Assert.True(f.MenuItem71.Enabled)
        Assert.Equal(Cursors.Cross, f.PictureBox10.Cursor)
        Assert.False(f.MenuItem14.Visible)
    End Sub

    <Fact>
    Public Sub DeleteAreaButtonTogglesTheAreaMode()
        Dim f = NewForm()
        ' The starting mode depends on earlier tests, so the test clicks twice and checks only
        ' that the mode flips and that the button reads "Cancel area selection" exactly while area
        ' mode is on.
        Raise(f.Button65, "OnClick", EventArgs.Empty)
        Dim first = Common.CommonAtt.DeleteAreaOfDefects
        Raise(f.Button65, "OnClick", EventArgs.Empty)
        Assert.NotEqual(first, Common.CommonAtt.DeleteAreaOfDefects)
        Assert.Equal(Common.CommonAtt.DeleteAreaOfDefects, f.Button65.Text = "Cancel area selection")
    End Sub

    <Fact>
    Public Sub ShowAllDiscontinuitiesFromMenuAndCheckBox()
        Dim f = NewForm()
        ' The starting value is read from shared state because earlier tests may have changed it;
        ' the menu item and the check box toggle the same flag and keep each other's check marks
        ' in step.
        Dim before = Common.CommonAtt.OverlayAllDefectsOnTracksPlateView
        f.MenuItem32.PerformClick()
        Assert.NotEqual(before, Common.CommonAtt.OverlayAllDefectsOnTracksPlateView)
        Assert.Equal(Not before, f.CheckBox23.Checked)
        Raise(f.CheckBox23, "OnClick", EventArgs.Empty)
        Assert.Equal(before, Common.CommonAtt.OverlayAllDefectsOnTracksPlateView)
        Assert.Equal(before, f.MenuItem32.Checked)
    End Sub

    <Fact>
    Public Sub PlateViewMeasureAndPatchOptions()
        Dim f = NewForm()
        ' RadioButton35 measures patches from the plate centre and RadioButton34 does not;
        ' CheckBox10 is flipped from whatever state it had, and ShowPatches must follow it.
        f.RadioButton35.Checked = True
        Assert.True(Common.CommonAtt.MeasurePatchPlateCentre)
        f.RadioButton34.Checked = True
        Assert.False(Common.CommonAtt.MeasurePatchPlateCentre)
        f.CheckBox10.Checked = Not f.CheckBox10.Checked
        Assert.Equal(f.CheckBox10.Checked, Common.CommonAtt.ShowPatches)
    End Sub
End Class
