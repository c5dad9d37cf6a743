' Event handlers and helpers for the floor-map form that switch area-selection modes, pick the
' annular shown, choose which surface's discontinuities are drawn, and import 3D inspection data.
' A surface choice goes through SelectedSufrace, which stores CurrentSurface_3D in the shared
' CommonAtt state. DisplaySelectedSurface then syncs the status bar and three context menus before
' the tank, plate or edit view is redrawn. A 3D import runs the external Floormap3DExporter
' through Start3DAcquisitionConversion into %UserProfile%\TEMP_EXPORT, then hands the first
' .FM3top file found there to the import routines. New-tank creation launches TankFileGenerator
' and imports the first .fm2 it produced through the override-import flags, which are cleared
' again afterwards. Many handlers read and write shared CommonAtt flags such as LoadFlag and
' DrawAnnularPlate, and swallow exceptions so a failed redraw leaves the form usable.
Imports System.IO
Imports System.Collections.ObjectModel
Imports System.Drawing.Drawing2D
Imports Newtonsoft.Json
Imports FloormapVS.Common
Imports FloormapVS.DataStruct
Imports FloormapVS.DBManager
Imports FloormapVS.FM2Reader
Imports FloormapVS.FM3OutputFileWriter
Imports FloormapVS.FM3DataLoader
Imports FloormapVS.FM3DataLinker
Imports FloormapVS.FM2toFM3DataLinker
Imports FloormapVS.FM3toFM2DataLinker
Imports FloormapVS.FMVSXMLLoader
Imports FloormapVS.FMVSXMLSaver
Imports FloormapVS.Reports
Imports FloormapVS.UpgradeData

Imports FloormapVS.UserModePermission



Imports System.IO.Path

Imports FloormapVS.TankData

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True while an area is being selected on the edit view, to change the surface of its
    ''' discontinuities (or add a UT verification) or to delete them.
    ''' </summary>
    Private SurfaceOriginArea_Toggle, deleteArea_Toggle As Boolean

    ''' <summary>
    ''' The first call enters area-selection mode: it raises the shared SurfaceOrigin_AreaOfDefects
    ''' flag and turns the matching button into a red cancel button. The next call ends the mode
    ''' through SurfaceOriginArea_Finished. Both change types share SurfaceOriginArea_Toggle, so
    ''' that next call can be of either type.
    ''' </summary>
    Public Sub Toggle_SurfaceOriginArea(ByVal ChangeType As EditSurface.DefectChange_WindowOption)
        If SurfaceOriginArea_Toggle = False Then
            Common.CommonAtt.SurfaceOrigin_AreaOfDefects = True
            SurfaceOriginArea_Toggle = True

            Select Case ChangeType
                Case EditSurface.DefectChange_WindowOption.SurfaceOrigin
                    Button66.Text = "Cancel surface origin selection"
                    Button66.ForeColor = Color.Red
                Case EditSurface.DefectChange_WindowOption.ProveUp
                    Button67.Text = "Cancel manual verification"
                    Button67.ForeColor = Color.Red
            End Select

            ' With an annular shown, PictureBox10 is repainted at once through DrawAnnular on a
            ' temporary Graphics. That Graphics is disposed straight after, because CreateGraphics
            ' leaves ownership with the caller.
            If Common.CommonAtt.DrawAnnularPlate = True Then
                Dim g As Graphics = PictureBox10.CreateGraphics
                DrawAnnular(g, PictureBox10, True)
                g.Dispose()
                Exit Sub
            End If
        Else
            SurfaceOriginArea_Finished(ChangeType)
        End If
    End Sub


    ''' <summary>
    ''' Clears both the shared flag and the local toggle, so the next Toggle_SurfaceOriginArea call
    ''' starts a new selection. It restores the idle caption and black text only on the button that
    ''' matches ChangeType.
    ''' </summary>
    Public Sub SurfaceOriginArea_Finished(ByVal ChangeType As EditSurface.DefectChange_WindowOption)
        Common.CommonAtt.SurfaceOrigin_AreaOfDefects = False
        SurfaceOriginArea_Toggle = False

        Select Case ChangeType
            Case EditSurface.DefectChange_WindowOption.SurfaceOrigin
                Button66.Text = "Select area to set surface origin"
                Button66.ForeColor = System.Drawing.Color.Black
            Case EditSurface.DefectChange_WindowOption.ProveUp
                Button67.Text = "Select area for manual UT verification"
                Button67.ForeColor = System.Drawing.Color.Black
        End Select
    End Sub

    Public Sub defectArea_Finished()
        Common.CommonAtt.DeleteAreaOfDefects = False
        deleteArea_Toggle = False

        Button65.Text = "Select an area to delete"
        Button65.ForeColor = Color.Black
    End Sub
    ''' <summary>
    ''' Works like the surface-origin toggle, but for deletion: DeleteAreaOfDefects and
    ''' deleteArea_Toggle rise together, and Button65 switches between select and cancel captions.
    ''' </summary>
    Public Sub Toggle_defectArea()
        If deleteArea_Toggle = False Then
            Button65.ForeColor = System.Drawing.Color.Red
            Button65.Text = "Cancel area selection"
            Common.CommonAtt.DeleteAreaOfDefects = True
            deleteArea_Toggle = True

            If Common.CommonAtt.DrawAnnularPlate = True Then
                Dim g As Graphics = PictureBox10.CreateGraphics
                DrawAnnular(g, PictureBox10, True)
                g.Dispose()
            End If
            ' Update paints the changed caption immediately instead of waiting for the message
            ' loop.
            Button65.Update()
            Exit Sub
        Else
            defectArea_Finished()
        End If
    End Sub

    Private Sub PictureBox17_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox17.Paint

    End Sub

    Private Sub PictureBox1_SizeChanged(sender As Object, e As EventArgs) Handles PictureBox1.SizeChanged

    End Sub

    Private Sub PictureBox17_SizeChanged(sender As Object, e As EventArgs) Handles PictureBox17.SizeChanged

    End Sub


    ''' <summary>
    ''' The zoom redraw is tied to releasing the slider, not to each scroll step.
    ''' </summary>
    Private Sub TrackBar19_MouseUp(sender As Object, e As MouseEventArgs) Handles TrackBar19.MouseUp
        DrawZoomingMouseUp()
    End Sub
    Private Sub ComboBox13_Click(sender As Object, e As EventArgs) Handles ComboBox13.Click

        ' Non-numeric combo text, e.g. empty before an annular is chosen, changes nothing.
        Dim NewAnnularValue As Integer
        If Not Integer.TryParse(ComboBox13.Text, NewAnnularValue) Then Exit Sub
        Try
            ' Choosing an annular resets zoom to PlateZoomDefault and the pan offset to the
            ' origin. AnnularScale is the slider value over 10, so a value of 25 gives 2.5.
            DisablePatchPlateWidthHeight()
            TrackBar12.Value = PlateZoomDefault
            Common.CommonAtt.AnnularScale = TrackBar12.Value / 10
            Common.CommonAtt.AnnularViewX = 0
            Common.CommonAtt.AnnularViewY = 0
            ' CurrentAnnular keeps the 1-based number typed in the combo, while AnnularIndex and
            ' AnnularIndexLock hold the 0-based index; annular 3 gives index 2.
            Common.CommonAtt.CurrentAnnular = NewAnnularValue
            Common.CommonAtt.AnnularIndex = NewAnnularValue - 1
            Common.CommonAtt.AnnularIndexLock = Common.CommonAtt.AnnularIndex


            Dim clsDrawAnnulars As New DrawAnnulars
            ' The drawn bitmap is cloned twice, once for the shared PLATEBMP and once for
            ' PictureBox3, so each holder disposes its own copy. The old images are disposed only
            ' after their replacements are assigned, so the control never points at a disposed
            ' image.
            Dim DrawnAnnular = clsDrawAnnulars.DrawAnnular(Me.PictureBox3, Common.CommonAtt.AnnularScale, Common.CommonAtt.AnnularIndex, False, False)
            Dim OldPlateBMP = Common.CommonAttributes.PLATEBMP
            Common.CommonAttributes.PLATEBMP = CType(DrawnAnnular.Clone, Bitmap)
            UpdatePlateViewAnnularInformation()
            Dim OldPlateImage = Me.PictureBox3.Image
            Me.PictureBox3.Image = CType(Common.CommonAttributes.PLATEBMP.Clone, Image)
            DrawnAnnular.Dispose()
            If OldPlateBMP IsNot Nothing Then OldPlateBMP.Dispose()
            If OldPlateImage IsNot Nothing Then OldPlateImage.Dispose()

            ' Set after drawing, so later plate-view redraws take the annular path.
            Common.CommonAtt.DrawAnnularPlate = True


            ' The defect list is rebuilt for the new annular, and ShowList is told whether the
            ' list panel is visible. A visible list shows a wait cursor during the rebuild.
            If Me.Panel_DefectList.Visible Then
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                ShowList(True)
                System.Windows.Forms.Cursor.Current = Cursors.Default
            Else
                ShowList(False)
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub TextBox34_TextChanged(sender As Object, e As EventArgs) Handles TextBox34.TextChanged
        Try
            ' Measure_ConvertToMM turns the typed text into millimetres. If the conversion throws,
            ' the exception is ignored and the previous width stays in effect while the user is
            ' still typing.
            Width_of_Single_Discontinuity_For_Annular = (Measure_ConvertToMM(TextBox34.Text))

        Catch ex As Exception

        End Try
    End Sub

    Private Sub TextBox35_TextChanged(sender As Object, e As EventArgs) Handles TextBox35.TextChanged
        Try
            ' Same handling as the width box: a failed conversion keeps the last height.
            Height_of_Single_Discontinuity_For_Annular = (Measure_ConvertToMM(TextBox35.Text))

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Flips OverlayAllDefectsOnTracksPlateView and sets MenuItem32 and CheckBox23 to the new
    ''' value, so both controls match the flag after each call. Callers do their own redraw.
    ''' </summary>
    Public Sub SwitchOverlayAllDefects()

        If Common.CommonAtt.OverlayAllDefectsOnTracksPlateView = True Then


            Common.CommonAtt.OverlayAllDefectsOnTracksPlateView = False

            Me.MenuItem32.Checked = False
            Me.CheckBox23.Checked = False

        Else

            Common.CommonAtt.OverlayAllDefectsOnTracksPlateView = True
            Me.MenuItem32.Checked = True
            Me.CheckBox23.Checked = True

        End If
    End Sub

    Private Sub MenuItem32_Click(sender As Object, e As EventArgs) Handles MenuItem32.Click
        SwitchOverlayAllDefects()


        ' The overlay changes what the plate view draws, so the view is redrawn in whichever mode,
        ' annular or plate, is current.
        If Common.CommonAtt.DrawAnnularPlate Then
            DrawAnnularPlate()
        Else
            DrawRefreshPlate()
        End If


    End Sub



    Private Sub CheckBox22_Click(sender As Object, e As EventArgs) Handles CheckBox22.Click
        TransparentTracks(False)
        RefreshDraw_TankCustomisation()
    End Sub

    Private Sub CheckBox23_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox23.CheckedChanged

    End Sub

    Private Sub CheckBox23_Click(sender As Object, e As EventArgs) Handles CheckBox23.Click
        ' A CheckBox has already toggled Checked when Click fires, so DefectCheck gets the new
        ' state. SwitchOverlayAllDefects then flips the overlay flag and writes the same value
        ' back to CheckBox23, provided the flag and box were in step before the click. Setting
        ' Checked in code raises only CheckedChanged, whose handler is empty, so no second click
        ' runs.
        CommonAtt.DefectCheck = CheckBox23.Checked
        SwitchOverlayAllDefects()
        DrawZoomingMouseUp()
    End Sub
    Private Sub ComboBox14_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox14.SelectedIndexChanged

    End Sub

    Private Sub ComboBox14_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboBox14.SelectionChangeCommitted
        Try
            Dim row As Integer
            Dim plate As Integer
            Dim s As New Statistics

            ' ComboFillInProgress suppresses events raised while the combo is being filled. The
            ' plate is shown only once data is loaded and RadioButton8 is checked.
            If Not ComboFillInProgress Then

                If Common.CommonAtt.LoadFlag = True Then

                    If RadioButton8.Checked = True Then

                        ' The combo index is 0-based, so one is added to form the plate number
                        ' passed to PlateToRowPlate. The X and Y it returns are each reduced by
                        ' one to get row and plate indices.
                        Dim p As Point = PlateToRowPlate(ComboBox14.SelectedIndex + 1)
                        row = p.X - 1
                        plate = p.Y - 1

                        s.ShowPlate(Me.PictureBox8, row, plate)
                    End If

                End If
            End If

        Catch ex As Exception

        End Try
    End Sub
    Private Sub ComboBox15_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboBox15.SelectionChangeCommitted

        Dim NewEditData As New EditData
        Try

            ' The selection is stored in EditRow and EditPlate before FillPlateData and
            ' ResetView_Edit run.
            Dim p As Point = PlateToRowPlate(ComboBox15.SelectedIndex + 1)
            EditRow = p.X - 1
            EditPlate = p.Y - 1
            NewEditData.FillPlateData()
            ResetView_Edit()
        Catch ex As Exception
            ' On any failure only EditPlate falls back to 0; EditRow keeps whatever value it was
            ' given before the error.
            EditPlate = 0
        End Try

    End Sub
    Private Sub Label141_Click(sender As Object, e As EventArgs) Handles Label141.Click

    End Sub
    Private Sub RadioButton34_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton34.CheckedChanged
        ' Both radio buttons raise CheckedChanged on a switch, but only the one becoming checked
        ' acts. So each switch sets MeasurePatchPlateCentre once and redraws the plate view once.
        If RadioButton34.Checked Then
            Common.CommonAtt.MeasurePatchPlateCentre = False
            Try
                If Common.CommonAtt.DrawAnnularPlate Then
                    DrawAnnularInPlateView()
                Else

                    Dim DRAW As New DrawPlate
                    DRAW.OnlyDraw(PictureBox3)
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub RadioButton35_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton35.CheckedChanged
        If RadioButton35.Checked Then
            ' Same redraw as RadioButton34, with the patch-plate measurement taken from the centre
            ' flag set to True.
            Common.CommonAtt.MeasurePatchPlateCentre = True
            Try
                If Common.CommonAtt.DrawAnnularPlate Then
                    DrawAnnularInPlateView()
                Else

                    Dim DRAW As New DrawPlate
                    DRAW.OnlyDraw(PictureBox3)
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub Form1_ResizeBegin(sender As Object, e As EventArgs) Handles Me.ResizeBegin

    End Sub

    Private Sub Form1_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        Try
            ' ZoomFactor is the slider value over 10. If reading it fails, both the factor and the
            ' slider go back to PlateZoomDefault before the redraw.
            Common.CommonAtt.ZoomFactor = TrackBar1.Value / 10

        Catch ex As Exception

            Common.CommonAtt.ZoomFactor = PlateZoomDefault / 10
            TrackBar1.Value = PlateZoomDefault

        End Try
        DrawZoomingMouseUp()

    End Sub


    Private Sub CheckBox12_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox12.CheckedChanged

    End Sub
    Private Sub TrackBar23_Scroll(sender As Object, e As EventArgs) Handles TrackBar23.Scroll

        ' Scrolling only records the size and updates the caption. The tank is redrawn on MouseUp
        ' or KeyUp, so dragging does not redraw at every step.
        Label183.Text = "Setting: " + TrackBar23.Value.ToString

        Common.CommonAtt.BloatedDefectSize = TrackBar23.Value

    End Sub
    Private Sub RadioButton36_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton36.CheckedChanged
        ' Acts only while the Tank View tab is selected, matched by its caption text.
        If RadioButton36.Checked = True And TabControl1.SelectedTab.Text = "Tank View" Then
            ShowEnhancedDiscontinuitiesOptions(DrawType.DrawTank)
        End If

    End Sub
    Private Sub RadioButton37_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton37.CheckedChanged
        If RadioButton37.Checked = True And TabControl1.SelectedTab.Text = "Tank Comparison" Then ShowEnhancedDiscontinuitiesOptions(DrawType.DrawTankComparison)
    End Sub
    ''' <summary>
    ''' Switches the tank views from the maximum-track display to bloated discontinuities sized by
    ''' TrackBar23. Once data is loaded, it redraws the view named by WhatToDraw.
    ''' </summary>
    Public Sub ShowEnhancedDiscontinuitiesOptions(ByVal WhatToDraw As DrawType)
        Common.CommonAtt.ShowMaxTrack = False

        Common.CommonAtt.BloatedDefectSize = TrackBar23.Value

        Common.CommonAtt.ShowBloatedDefects = True
        ' Checking both radio buttons keeps the two tabs in step. When this is called from
        ' RadioButton36's handler on Tank View, setting RadioButton37 raises its CheckedChanged.
        ' That handler acts only on Tank Comparison, so the call does not repeat, and setting an
        ' already-checked button raises nothing.
        RadioButton36.Checked = True
        RadioButton37.Checked = True
        TrackBar23.Enabled = True
        If Common.CommonAtt.LoadFlag = True Then

            ' RadioButton36 was checked just above, so this branch runs whenever LoadFlag is set.
            If RadioButton36.Checked = True Then
                CheckBox12.Enabled = True
                CheckBox3.Enabled = True
                TrackBar3.Enabled = True
                Label19.Enabled = True

                ' Row and plate numbering is switched on in both the shared flags and the tank
                ' data before drawing.
                Common.CommonAtt.RowPlateText = True
                TankData.Tank.RowPlateNumbering = True


                Me.Cursor = Cursors.WaitCursor

                Select Case WhatToDraw
                    Case DrawType.DrawTank
                        DrawTank()
                    Case DrawType.DrawTankComparison
                        RedrawComparisonTank()
                End Select


                Me.Cursor = Cursors.Default

            End If

        End If
    End Sub
    Private Sub TrackBar23_MouseUp(sender As Object, e As MouseEventArgs) Handles TrackBar23.MouseUp
        ' Same redraw as on KeyUp, so mouse and keyboard changes of TrackBar23 both reach the tank
        ' view. The redraw happens only while data is loaded and RadioButton36 is checked.
        Common.CommonAtt.BloatedDefectSize = TrackBar23.Value
        If Common.CommonAtt.LoadFlag = True Then

            If RadioButton36.Checked = True Then

                Me.Cursor = Cursors.WaitCursor
                DrawTank()
                Me.Cursor = Cursors.Default

            End If


        End If
    End Sub

    Private Sub TrackBar23_KeyUp(sender As Object, e As KeyEventArgs) Handles TrackBar23.KeyUp
        Common.CommonAtt.BloatedDefectSize = TrackBar23.Value
        If Common.CommonAtt.LoadFlag = True Then

            If RadioButton36.Checked = True Then

                Me.Cursor = Cursors.WaitCursor
                DrawTank()
                Me.Cursor = Cursors.Default

            End If


        End If
    End Sub


    Private Sub MenuItem34_Click(sender As Object, e As EventArgs) Handles MenuItem34.Click, CreateNewTankToolStripMenuItem.Click
        ' Mono's File drop-down holds the pointer until this returns; the generator's window needs it.
        FileToolStripMenuItem.DropDown.Capture = False
        CreateNewTank()
    End Sub

    ''' <summary>
    ''' Runs the external TankFileGenerator from its own folder and waits for it. Exit code 1 means
    ''' a tank was generated. The first .fm2 under the profile's TankFileGenerator\Generated_Tank
    ''' folder is then imported through ImportVSProcess with the override-import flags set.
    ''' </summary>
    Public Sub CreateNewTank()
        Dim TempDirectory = ".\TankFileGenerator"


        Dim ExitCodeGenerator As Integer

        Dim ImportFiles As Boolean = False
        ' Prepares the generator folder's permissions with ImportFiles False; the returned value
        ' is not checked here.
        Wizard.SetTempFolderPermision(TempDirectory, ImportFiles)

        Dim AppDirectory As String = (System.Windows.Forms.Application.StartupPath)
        ' The working directory is switched so the generator's relative paths resolve inside its
        ' folder. It is switched back right after the generator exits.
        System.IO.Directory.SetCurrentDirectory(TempDirectory)

        ' If the executable is missing, ExitCodeGenerator stays 0 and nothing is imported.
        ' WaitForExit with Integer.MaxValue milliseconds blocks this thread until the generator
        ' closes.
        If System.IO.File.Exists(".\TankFileGenerator.exe") Then
            Dim Process As Process = System.Diagnostics.Process.Start(".\TankFileGenerator.exe")
            Process.WaitForExit(Integer.MaxValue)
            ExitCodeGenerator = Process.ExitCode
        End If
        System.IO.Directory.SetCurrentDirectory(AppDirectory)
        If ExitCodeGenerator = 1 Then 'we create a new tank
            Dim NewTankName = "TankFileGenerator"
            Dim NewTankName1 = "Generated_Tank"

            Dim NewTankFileLocation As String = System.IO.Path.Combine(System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), NewTankName), NewTankName1)

            Dim NewTankFileLocation_ArrayofStringFiles As ReadOnlyCollection(Of String) = FileIO.FileSystem.GetFiles(NewTankFileLocation, FileIO.SearchOption.SearchAllSubDirectories, "*.fm2")

            If NewTankFileLocation_ArrayofStringFiles.Count > 0 Then
                ' The first match is split on backslashes and only its last piece, the file name,
                ' is kept. Joined to NewTankFileLocation, it forms the path ImportVSProcess reads
                ' through OverrideImport_DirectoryString.
                Dim FilePaths() = Split(NewTankFileLocation_ArrayofStringFiles.Item(0), "\")
                Common.CommonAtt.OverrideImport_Flag = True
                Common.CommonAtt.OverrideImport_DirectoryString = System.IO.Path.Combine(NewTankFileLocation, FilePaths(FilePaths.Count - 1).ToString) ' +Filename that we wish to import
                ImportVSProcess()

            End If

        End If

        ' Cleared on every path, whether or not an import ran, so the override covers this one
        ' import only.
        Common.CommonAtt.OverrideImport_Flag = False


    End Sub

    Private Sub MenuItem64_Click(sender As Object, e As EventArgs) Handles MenuItem64.Click
        ' Starts drawing a new polygon in the edit view. The group box is expanded if collapsed,
        ' GroupBox9 and TrackBar22 are disabled, Panel28 is hidden and MenuItem71 is enabled. The
        ' cursor becomes a cross and PolygonPoints is reset to a single slot.
        If GB49Expanded = False Then
            Button49.PerformClick()

        End If
        Me.GroupBox9.Enabled = False
        Me.TrackBar22.Enabled = False
        Me.MenuItem71.Enabled = True
        Common.CommonAtt.SingleDefect = False
        Me.Panel28.Visible = False

        Me.PictureBox10.Cursor = Cursors.Cross

        Common.CommonAtt.NewPolygon = True
        ReDim Common.CommonAtt.PolygonPoints(0)
        ' Hides the edit-plate context items listed in VisibleDisableEditPlateMenu while the
        ' polygon is drawn.
        Me.VisibleDisableEditPlateMenu(False)
    End Sub
    ''' <summary>
    ''' Shows or hides a fixed set of context-menu items in one place, including the edit-plate
    ''' surface choices MenuItem84 to MenuItem86 and MenuItem96.
    ''' </summary>
    Public Sub VisibleDisableEditPlateMenu(ByVal Visible As Boolean)

        MenuItem84.Visible = Visible
        MenuItem85.Visible = Visible
        MenuItem86.Visible = Visible
        MenuItem96.Visible = Visible

        MenuItem14.Visible = Visible
        MenuItem15.Visible = Visible
        MenuItem16.Visible = Visible
        MenuItem47.Visible = Visible
        MenuItem49.Visible = Visible
        MenuItem52.Visible = Visible
        MenuItem56.Visible = Visible
        MenuItem57.Visible = Visible
        MenuItem89.Visible = Visible
        MenuItem92.Visible = Visible
        MenuItem94.Visible = Visible

    End Sub
    Private Sub MenuItem71_Click(sender As Object, e As EventArgs) Handles MenuItem71.Click

        MenuItem29.PerformClick()

        ' When PolygonPoints has fewer than 4 entries after MenuItem29's handler runs, the
        ' controls that MenuItem64 disabled are restored and MenuItem71 is turned off again. With
        ' 4 or more entries, they stay as that handler left them.
        If Common.CommonAtt.PolygonPoints.Length < 4 Then

            Me.GroupBox9.Enabled = True
            Me.TrackBar22.Enabled = True
            Me.Panel28.Visible = True
            Me.MenuItem71.Enabled = False


        End If

    End Sub

    Private Sub ComboBox15_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox15.SelectedIndexChanged


    End Sub
    Private Sub MenuItem72_Click(sender As Object, e As EventArgs) Handles MenuItem72.Click
        If GB49Expanded = False Then
            Button49.PerformClick()
        End If
        Panel25.Visible = True
        Button54.PerformClick()
    End Sub

    Private Sub MenuItem73_Click(sender As Object, e As EventArgs) Handles MenuItem73.Click
        MenuItem30.PerformClick()
    End Sub
    Private Sub MenuItem74_Click(sender As Object, e As EventArgs) Handles MenuItem74.Click
        Try
            Dim i As Integer

            ' Removes the vertex at SelectedPoly from DefectPoly(0) by shifting every later entry
            ' down one place. For a 5-point polygon with SelectedPoly 2, Poly(2) takes Poly(3) and
            ' Poly(3) takes Poly(4).
            For i = Common.CommonAtt.SelectedPoly To TankData.Tank.Row(EditRow).Plates(EditPlate).DefectPoly(0).Poly.Length - 2
                TankData.Tank.Row(EditRow).Plates(EditPlate).DefectPoly(0).Poly(i) = TankData.Tank.Row(EditRow).Plates(EditPlate).DefectPoly(0).Poly(i + 1)
            Next


            ' The upper bound of Length - 2 drops the now-duplicated last entry, so the 5-point
            ' example ends with 4. Any exception is swallowed by the Catch, and the plate is then
            ' not redrawn.
            ReDim Preserve TankData.Tank.Row(EditRow).Plates(EditPlate).DefectPoly(0).Poly(TankData.Tank.Row(EditRow).Plates(EditPlate).DefectPoly(0).Poly.Length - 2)

            ' ConditionPlateMaximum is called on the changed data before RedrawEditPlate and
            ' PictureBox10.Update paint it.
            ConditionPlateMaximum()

            RedrawEditPlate()

            PictureBox10.Update()
        Catch ex As Exception

        End Try
    End Sub

    Public Sub Start3DAcquisitionConversion(ByVal fm3inspFile As String, ByVal tempOutputFolder As String, ByVal ImportType As Common.ImportType)

        Dim SpecificPath = Common.CommonAtt.ImporterDir
        Dim AppDirectory As String = (System.Windows.Forms.Application.StartupPath)

        ' The parts are joined by plain concatenation, so ImporterDir sits directly after
        ' StartupPath and before \Floormap3DExporter.exe.
        Dim Floormap3DPath = AppDirectory & SpecificPath & "\Floormap3DExporter.exe"

        If System.IO.File.Exists(Floormap3DPath) Then
            Dim ExitCodeGenerator As Integer
            Dim arguments As String

            Select Case ImportType

                Case Common.ImportType.Plate, Common.ImportType.RecentInspection
                    ' Each argument is wrapped in Chr(34) double quotes so paths containing spaces
                    ' arrive as single arguments. A single plate passes a fourth "true", the
                    ' exporter's single-plate mode; the other types pass three arguments.
                    arguments = " " + Chr(34) + fm3inspFile + Chr(34) + " " + Chr(34) + tempOutputFolder + Chr(34) + " " + Chr(34) + "true" + Chr(34) + " " + Chr(34) + "true" + Chr(34)
                ' The Tank form, the one ImportFloormap3D uses, is the only one built without a
                ' leading space. RecentInspection shares the four-argument plate form.
                Case Common.ImportType.Tank
                    arguments = Chr(34) + fm3inspFile + Chr(34) + " " + Chr(34) + tempOutputFolder + Chr(34) + " " + Chr(34) + "true" + Chr(34)
                Case Else
                    arguments = " " + Chr(34) + fm3inspFile + Chr(34) + " " + Chr(34) + tempOutputFolder + Chr(34) + " " + Chr(34) + "true" + Chr(34)

            End Select


            Dim Process As New System.Diagnostics.Process
            Process.StartInfo.CreateNoWindow = True
            Process.StartInfo.RedirectStandardOutput = False
            Process.StartInfo.RedirectStandardInput = False
            ' UseShellExecute False starts the executable directly, which CreateNoWindow needs in
            ' order to take effect; together with the hidden window style, the exporter runs
            ' without a visible console.
            Process.StartInfo.UseShellExecute = False

            Process.StartInfo.Arguments = arguments
            ' Under Mono the exporter finds the assemblies beside it only through a path with the
            ' system's own separator.
            Process.StartInfo.FileName = Floormap3DPath.Replace("\", Path.DirectorySeparatorChar)
            Process.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            ' Earlier output is removed first, so the .FM3top search after the run sees this
            ' conversion's files. A failed delete is ignored, and CreateDirectory then leaves the
            ' existing folder in place.
            If System.IO.Directory.Exists(tempOutputFolder) Then
                Try
                    System.IO.Directory.Delete(tempOutputFolder, True)
                Catch
                End Try
            End If

            System.IO.Directory.CreateDirectory(tempOutputFolder)
            Process.Start()
            ' WaitForExit without a timeout blocks the UI thread until the exporter finishes.
            Process.WaitForExit()


            ExitCodeGenerator = Process.ExitCode

        End If
        ' Restores the working directory and clears the override flag whether or not the exporter
        ' existed.
        System.IO.Directory.SetCurrentDirectory(AppDirectory)
        Common.CommonAtt.OverrideImport_Flag = False


    End Sub

    Public Sub SetFolderPermission(ByVal directory As String)

        Try


            ' Grants the current Windows user DeleteSubdirectoriesAndFiles on the folder,
            ' inherited by its subfolders and files. Any failure, such as a missing folder or
            ' refused access, is ignored.
            Dim folderInfo As DirectoryInfo = New DirectoryInfo(directory)
            Dim ds As System.Security.AccessControl.DirectorySecurity = folderInfo.GetAccessControl()
            ds.AddAccessRule(New System.Security.AccessControl.FileSystemAccessRule(System.Security.Principal.WindowsIdentity.GetCurrent().Name, System.Security.AccessControl.FileSystemRights.DeleteSubdirectoriesAndFiles,
                                                                                   System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit,
                                                                                   System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Allow))

            folderInfo.SetAccessControl(ds)
        Catch exp As System.Exception

        End Try


    End Sub
    ''' <summary>
    ''' Imports a 3D inspection. A fresh import converts a chosen .fm3insp into
    ''' %UserProfile%\TEMP_EXPORT. Recovery reuses whatever an earlier conversion left in that
    ''' folder. Cancelling the threshold dialog in either mode makes the form visible again and
    ''' stops. Additional adds the converted plates to the loaded tank.
    ''' </summary>
    Public Sub ImportFloormap3D(ByVal RecoverPreviousConvertedData As Boolean, Optional ByVal Additional As Boolean = False)
        ' CheckFileExists limits the choice to .fm3insp files that exist.
        OpenFileDialog1.Filter = "FM3D Inspection File |*.fm3insp"
        OpenFileDialog1.ShowReadOnly = False
        OpenFileDialog1.CheckFileExists = True
        Dim TempDirectory = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) + "\TEMP_EXPORT"
        If RecoverPreviousConvertedData = False Then

            If OpenFileDialog1.ShowDialog(Forms.FormParent) = DialogResult.OK Then


                Dim New3DImportData As New Import
                ' The threshold dialog comes before conversion, so cancelling it skips the
                ' exporter entirely.
                Dim result = New3DImportData.setThreshold(Me, True)
                If result = DialogResult.Cancel Then
                    Me.Visible = True
                    Exit Sub

                End If
                Dim ImportFiles As Boolean = True


                ' Conversion runs only when SetTempFolderPermision reports success. The Tank
                ' argument form is used here for additional imports too.
                If Wizard.SetTempFolderPermision(TempDirectory, ImportFiles) = True Then

                    Start3DAcquisitionConversion(OpenFileDialog1.FileName, TempDirectory, ImportType.Tank)

                    ' Scans TEMP_EXPORT and takes the first file whose extension equals .FM3top
                    ' ignoring case; PLATES.fm3top would match. Later matches are ignored, and
                    ' with no match the sub returns without importing.
                    Dim LocalPath As String() = Directory.GetFiles(TempDirectory & "\")
                    Dim Filename = ""
                    For Each LocalPath_Filename As String In LocalPath

                        Filename = LocalPath_Filename

                        If String.Compare(System.IO.Path.GetExtension(Filename), ".FM3top", True) = 0 Then
                            If Filename = Nothing Then

                                Exit Sub

                            Else
                                Common.CommonAtt.TempFileLocation_3D = Filename
                                ' Additional routes to ImportAdditional3DProcess; otherwise
                                ' ImportFM3DProcess runs on the stored TempFileLocation_3D.
                                If Additional Then ImportAdditional3DProcess() Else ImportFM3DProcess()
                                Exit Sub

                            End If
                        End If

                    Next

                Else
                    Exit Sub ' CANCEL THE IMPORT PROCESS AS WE CANT HAVE PROPER FILE PERMISSIONS!
                End If


            End If

        ElseIf RecoverPreviousConvertedData = True Then


            ' Recovery also asks for the threshold but does not run the exporter. It always uses
            ' ImportFM3DProcess, because Additional is not consulted on this path.
            Dim New3DImportData As New Import
            Dim result = New3DImportData.setThreshold(Me, True)
            If result = DialogResult.Cancel Then
                Me.Visible = True
                Exit Sub

            End If
            Dim LocalPath As String() = Directory.GetFiles(TempDirectory & "\")
            Dim Filename = ""
            For Each LocalPath_Filename As String In LocalPath

                Filename = LocalPath_Filename

                If String.Compare(System.IO.Path.GetExtension(Filename), ".FM3top", True) = 0 Then
                    If Filename = Nothing Then

                        Exit For

                    Else
                        Common.CommonAtt.TempFileLocation_3D = Filename
                        ImportFM3DProcess()
                        Exit Sub

                    End If
                End If
            Next
        End If

    End Sub

    Private Sub MenuItem76_Click(sender As Object, e As EventArgs) Handles MenuItem76.Click, Floormap3DDataToolStripMenuItem.Click
        ImportFloormap3D(False)
    End Sub

    Private Sub MenuItem98_Click(sender As Object, e As EventArgs) Handles MenuItem98.Click, AdditionalFloormap3DDataToolStripMenuItem.Click
        ImportFloormap3D(False, True)
    End Sub

    Private Sub RecoverImportedFloormap3DDataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RecoverImportedFloormap3DDataToolStripMenuItem.Click
        ImportFloormap3D(True)
    End Sub

    Private Sub MenuItem78_Click(sender As Object, e As EventArgs) Handles MenuItem78.Click
        DrawPlateSelectedSide(SurfaceType.Top)

    End Sub

    Private Sub MenuItem77_Click(sender As Object, e As EventArgs) Handles MenuItem77.Click
        DrawPlateSelectedSide(SurfaceType.Both)

    End Sub
    Private Sub MenuItem79_Click(sender As Object, e As EventArgs) Handles MenuItem79.Click
        DrawPlateSelectedSide(SurfaceType.Bottom)

    End Sub

    Private Sub MenuItem97_Click(sender As Object, e As EventArgs) Handles MenuItem97.Click
        DrawPlateSelectedSide(SurfaceType.IdentifyTopBottom)
    End Sub
    ''' <summary>
    ''' Stores the surface and redraws the plate view in annular or plate mode. For FM3D data it
    ''' also rebuilds the defect list when that list is visible.
    ''' </summary>
    Public Sub DrawPlateSelectedSide(ByVal Surface As SurfaceType)

        SelectedSufrace(Surface)

        If Common.CommonAtt.DrawAnnularPlate = True Then
            Me.DrawAnnularPlate()
        Else
            DrawRefreshPlate()
        End If

        If Common.CommonAtt.MachineUsed = MachineType.FM3D Then
            Try


                If Me.Panel_DefectList.Visible Then
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    ShowList(True)
                End If


            Catch err As System.Exception
                MessageBox.Show(err.ToString)
            End Try


            ' The cursor is reset outside the Try, so an error message does not leave the wait
            ' cursor set.
            System.Windows.Forms.Cursor.Current = Cursors.Default

        End If

    End Sub
    Public Sub SelectedSufrace(ByVal Surface As Common.SurfaceType)

        Select Case Surface
            Case SurfaceType.Top

                Common.CommonAtt.CurrentSurface_3D = SurfaceType.Top
                Me.Panel56.Visible = False
            Case SurfaceType.Bottom

                Common.CommonAtt.CurrentSurface_3D = SurfaceType.Bottom
                Me.Panel56.Visible = False
            Case SurfaceType.Both

                Common.CommonAtt.CurrentSurface_3D = SurfaceType.Both
                Me.Panel56.Visible = False
            Case SurfaceType.IdentifyTopBottom

                Common.CommonAtt.CurrentSurface_3D = SurfaceType.IdentifyTopBottom
                ' Panel56 is shown, filling its container, only for IdentifyTopBottom; every other
                ' choice hides it.
                Me.Panel56.Dock = System.Windows.Forms.DockStyle.Fill
                Me.Panel56.Visible = True
            Case Else

                ' Values outside the four handled ones fall back to Both.
                Common.CommonAtt.CurrentSurface_3D = SurfaceType.Both
                Me.Panel56.Visible = False
        End Select
        ' Refresh and DoEvents let the panel change paint before the menus and status text are
        ' updated and the caller's redraw begins.
        Panel8.Refresh()
        Application.DoEvents()
        DisplaySelectedSurface()
    End Sub


    ''' <summary>
    ''' Clears the surface checks in the tank, plate and edit-plate menus, so DisplaySelectedSurface
    ''' can set one item per menu.
    ''' </summary>
    Public Sub ResetTopBottomContextChecks()
        MenuItem82.Checked = False
        MenuItem85.Checked = False
        MenuItem83.Checked = False
        MenuItem86.Checked = False
        MenuItem81.Checked = False
        MenuItem84.Checked = False
        MenuItem95.Checked = False
        MenuItem96.Checked = False
        MenuItem97.Checked = False
        MenuItem77.Checked = False
        MenuItem78.Checked = False
        MenuItem79.Checked = False
        MenuItem97.Checked = False


    End Sub

    Public Sub DisplaySelectedSurface()


        ResetTopBottomContextChecks()
        ' Each surface checks one item per menu. Top checks MenuItem82 (tank), MenuItem85 (edit
        ' plate) and MenuItem78 (plate), the same items whose clicks select Top.
        Select Case Common.CommonAtt.CurrentSurface_3D

            Case SurfaceType.Top
                StatusBar1.Panels(1).Text = "Showing TOP surface defects"
                MenuItem82.Checked = True
                MenuItem85.Checked = True
                MenuItem78.Checked = True
            Case SurfaceType.Bottom
                StatusBar1.Panels(1).Text = "Showing BOTTOM surface defects"
                MenuItem83.Checked = True
                MenuItem86.Checked = True
                MenuItem79.Checked = True
            Case SurfaceType.Both
                StatusBar1.Panels(1).Text = "Showing TOP and BOTTOM surface defects"
                MenuItem81.Checked = True
                MenuItem84.Checked = True
                MenuItem77.Checked = True
            Case SurfaceType.IdentifyTopBottom
                StatusBar1.Panels(1).Text = "Identifying TOP and BOTTOM surface defects"
                MenuItem95.Checked = True
                MenuItem96.Checked = True
                MenuItem97.Checked = True
            Case Else
                StatusBar1.Panels(1).Text = "Showing TOP and BOTTOM surface defects"
                MenuItem81.Checked = True
                MenuItem84.Checked = True
                MenuItem77.Checked = True

        End Select

    End Sub

    Private Sub TankMenu_Popup(sender As Object, e As EventArgs) Handles TankMenu.Popup

    End Sub
    Private Sub MenuItem81_Click(sender As Object, e As EventArgs) Handles MenuItem81.Click

        DrawTankSelectedSide(SurfaceType.Both)

    End Sub

    Private Sub MenuItem82_Click(sender As Object, e As EventArgs) Handles MenuItem82.Click

        DrawTankSelectedSide(SurfaceType.Top)

    End Sub

    Private Sub MenuItem83_Click(sender As Object, e As EventArgs) Handles MenuItem83.Click

        DrawTankSelectedSide(SurfaceType.Bottom)

    End Sub

    Private Sub MenuItem95_Click(sender As Object, e As EventArgs) Handles MenuItem95.Click
        DrawTankSelectedSide(SurfaceType.IdentifyTopBottom)
    End Sub
    ''' <summary>
    ''' Unlike the plate views, the tank redraw has no annular branch and no defect-list refresh.
    ''' </summary>
    Public Sub DrawTankSelectedSide(ByVal Surface As SurfaceType)

        SelectedSufrace(Surface)

        DrawTank()

    End Sub


    Private Sub Label183_Paint(sender As Object, e As PaintEventArgs) Handles Label183.Paint

    End Sub

    Private Sub MenuItem84_Click(sender As Object, e As EventArgs) Handles MenuItem84.Click
        DrawEditPlateSelectedSide(SurfaceType.Both)
    End Sub

    Private Sub MenuItem85_Click(sender As Object, e As EventArgs) Handles MenuItem85.Click
        DrawEditPlateSelectedSide(SurfaceType.Top)

    End Sub

    Private Sub MenuItem86_Click(sender As Object, e As EventArgs) Handles MenuItem86.Click
        DrawEditPlateSelectedSide(SurfaceType.Bottom)
    End Sub

    Private Sub MenuItem103_Click(sender As Object, e As EventArgs) Handles MenuItem103.Click
        DrawEditPlateSelectedSide(SurfaceType.Both)

    End Sub

    Private Sub MenuItem104_Click(sender As Object, e As EventArgs) Handles MenuItem104.Click
        DrawEditPlateSelectedSide(SurfaceType.Top)

    End Sub

    Private Sub MenuItem105_Click(sender As Object, e As EventArgs) Handles MenuItem105.Click
        DrawEditPlateSelectedSide(SurfaceType.Bottom)

    End Sub


    Private Sub MenuItem106_Click(sender As Object, e As EventArgs) Handles MenuItem106.Click, MenuItem96.Click

        DrawEditPlateSelectedSide(SurfaceType.IdentifyTopBottom)

    End Sub
    ''' <summary>
    ''' MenuItem84-86, MenuItem96 and MenuItem103-106 route here. Only MenuItem96 and MenuItem106
    ''' select IdentifyTopBottom.
    ''' </summary>
    Public Sub DrawEditPlateSelectedSide(ByVal Surface As SurfaceType)

        SelectedSufrace(Surface)

        ' An annular is redrawn directly on PictureBox10 through a temporary Graphics. Otherwise
        ' DrawEditPlate draws the plate at EditRow and EditPlate with the current EditPlateScale.
        If Common.CommonAtt.DrawAnnularPlate = True Then
            Dim myGraphics As Graphics = PictureBox10.CreateGraphics
            DrawAnnular(myGraphics, PictureBox10, True)
            myGraphics.Dispose()
        Else

            Dim EDrawPlate As New DrawPlate
            EDrawPlate.DrawEditPlate(
                   EditRow,
                   EditPlate,
                   PictureBox10,
                   CommonAtt.EditPlateScale, False)

        End If

    End Sub
End Class
