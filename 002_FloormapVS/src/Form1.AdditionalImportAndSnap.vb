' Handlers for the main form that cover five areas: patch corner radius, the annular ring number,
' importing extra scan data, the plate snap and move options, and editing defects and comments on
' annular plates. The two import functions start a worker thread and wait for it in a loop. The
' worker and this form share the ThreadExecuting, ShowProgress, ProgVal, UpperLabel, LowerLabel,
' cancelled and import_successful fields. Most handlers first write a setting into CommonAtt and
' then redraw the affected picture, so CommonAtt is set before any drawing call that reads it.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Drawing.Text
Imports MilaBex

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rounds the corners of the current patch and shows the resulting radius in Label190. The
    ''' patch belongs to either the selected annular plate or the selected row and plate, depending
    ''' on CommonAtt.DrawAnnularPlate.
    ''' </summary>
    Private Sub Update_PatChRadius()
        Dim PatchEdits As New Patch

        Dim RadVal As Single
        ' RadVal starts as the raw track bar position, used as a percentage of half the patch's
        ' shorter side.
        RadVal = TrackBar21.Value

        ' The radius is limited by the shorter side of the patch.
        Dim ShorterSide As Single

        'get smallest value of width and height
        If CommonAtt.DrawAnnularPlate = True Then
            ' Round_the_patch is given the raw track bar value. The scaled RadVal below is used
            ' only for the label.
            PatchEdits.Round_the_patch(0, 0, CommonAtt.AnnularIndex, CurrentPatch, TrackBar21.Value, True)
            If AnnularPatch.AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).Width < AnnularPatch.AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).Height Then
                ShorterSide = AnnularPatch.AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).Width
            Else
                ShorterSide = AnnularPatch.AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).Height
            End If
        Else
            ' PlateCoor holds 1-based row and plate numbers, so 1 is subtracted to index
            ' TankData.Tank.Row and Plates.
            PatchEdits.Round_the_patch(SinglePlateStruct.PlateCoor.Row - 1, SinglePlateStruct.PlateCoor.Plate - 1, 0, CurrentPatch, TrackBar21.Value, False)
            If TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).Width < TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).Height Then
                ShorterSide = TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).Width
            Else
                ShorterSide = TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).Height
            End If
        End If

        ' A track bar value of 0 or 1 shows a radius of zero. For example, with value 50 and a
        ' patch 400 wide by 600 high, the shorter side is 400, so RadVal = 0.5 * 200 = 100.
        If RadVal > 1 Then
            RadVal = (RadVal / 100) * (ShorterSide / 2)
        Else
            RadVal = 0
        End If
        ' Continuing the example, 100 / 10 / 100 = 0.1, rounded to CommonAtt.dp places and
        ' multiplied by 10, gives 1 before Measure_Display formats it.
        Label190.Text = Measure_Display(Math.Round((Math.Round(RadVal / 10 / 100, CommonAtt.dp)) * 10, CommonAtt.dp)).ToString()
    End Sub


    Private Sub TextBox29_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox29.TextChanged
    End Sub

    Private Sub TextBox33_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox33.TextChanged
    End Sub

    ''' <summary>
    ''' Applies a typed annular ring number when Return is pressed. The logic is the same as in
    ''' TextBox33_LostFocus, so a change to one needs the same change in the other.
    ''' </summary>
    Private Sub TextBox33_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox33.KeyUp
        Try
            If e.KeyCode = Keys.Return Then
                Dim ConvertVal As Integer
                ' The box holds a 1-based ring number. If the text is not a whole number, Convert
                ' throws and the outer Catch leaves every setting unchanged.
                ConvertVal = Convert.ToInt32(TextBox33.Text)
                CommonAtt.annular_ring_number = ConvertVal - 1
                Dim ValNum As Integer
                Try
                    ' If the Annular array has not been created, reading Length throws and ValNum
                    ' falls back to 1.
                    ValNum = TankData.Outer_Annulars.Annular.Length
                Catch ex As Exception
                    ValNum = 1
                End Try
                ' The array is resized only when the typed number minus one reaches its length.
                ' For example, typing 5 with 3 entries gives 4 >= 3, so it is resized to upper
                ' bound 3, which is 4 entries, and the existing entries are kept.
                If ConvertVal - 1 >= ValNum Then
                    ReDim Preserve TankData.Outer_Annulars.Annular(ConvertVal - 2)

                End If
                ' The settings for the chosen ring are loaded only after annular_ring_number has
                ' been set and the array resized.
                AnnularSettingsRetrive(CommonAtt.annular_ring_number)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RadioButton23_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton23.CheckedChanged
    End Sub

    ''' <summary>
    ''' Runs the same ring number parsing and resizing as the Return key path, so leaving the box
    ''' without pressing Return still applies the value.
    ''' </summary>
    Private Sub TextBox33_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox33.LostFocus
        Try
            Dim ConvertVal As Integer
            ConvertVal = Convert.ToInt32(TextBox33.Text)
            CommonAtt.annular_ring_number = ConvertVal - 1
            Dim ValNum As Integer
            Try
                ValNum = TankData.Outer_Annulars.Annular.Length
            Catch ex As Exception
                ValNum = 1
            End Try
            If ConvertVal - 1 >= ValNum Then
                ReDim Preserve TankData.Outer_Annulars.Annular(ConvertVal - 2)

            End If
            AnnularSettingsRetrive(CommonAtt.annular_ring_number)
        Catch ex As Exception
        End Try

    End Sub


    Private Sub ComboBox11_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox11.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Adds more raw plate files to the tank that is already loaded, after the user confirms. It
    ''' then refills the row and annular combos and redraws the tank from a zero scroll offset.
    ''' Every exception is swallowed, so a failed step just skips the steps after it in the same
    ''' Try.
    ''' </summary>
    Public Sub ImportAdditionalFMVSdata()
        Try
            Dim Request As Integer
            Request = MessageBox.Show("Importing additional plates will add raw plate files (*.fm2) to the loaded tank.  No current displayed plate files will be overwritten", "Additional Import", MessageBoxButtons.OKCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

            If Request = DialogResult.OK Then
                Dim settings As New Import

                ' The import thresholds are set before the worker thread starts reading files.
                settings.setThreshold(Me, False)

                Try
                    'Import from saved data
                    ImportAdditionalVSProcess()
                Catch ex As Exception
                End Try

                'Need to clear existing combos and re-fill
                Dim settmp As New EditData
                ' Combos are refilled after the import, so newly added rows and annulars appear in
                ' them.
                settmp.FillRowComboEditData()
                FillAnnularComboBoxPlateView(True)

                'redraw the tank image
                Try
                    ' The temporary scroll offsets are zeroed before ResetTankDraw, so the redrawn
                    ' tank starts at the origin and not at the old view position.
                    CommonAtt.ScrollOffsetX_Tank_temp = 0
                    CommonAtt.ScrollOffsetY_Tank_temp = 0
                    ResetTankDraw(True)
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MenuItem61_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem61.Click, AdditionalFloormapVSDataToolStripMenuItem.Click
        'Show new plates to import
        ImportAdditionalFMVSdata()
    End Sub

    ''' <summary>
    ''' Runs importAdditionVS on a worker thread while this thread keeps the UI alive and mirrors
    ''' its progress. It returns True only when the import was not cancelled, and the default False
    ''' otherwise. The body matches ImportAdditional3DProcess except for the worker method, so edits
    ''' should be made to both.
    ''' </summary>
    Public Function ImportAdditionalVSProcess() As Boolean
        cancelled = False

        Dim MLP_loaded As Boolean   'return variable

        Dim Proc1 As New System.Threading.Thread(AddressOf importAdditionVS)   'start the import running on a thread object
        Dim import_messages As New Import_logg
        ' The log is cleared before the worker starts, so only messages from this import are shown
        ' at the end.
        import_messages.clear_Log()  'clear the log of any old stuff
        import_messages.write_to_log("Importing additional data") 'write log first line

        ' import_successful is reset here, so the success log is shown only if the worker sets it
        ' again during this run.
        import_successful = False
        Proc1.Priority = Threading.ThreadPriority.Normal
        ' ThreadExecuting is set before the worker is started, and the loops below wait on flags
        ' shared with it.
        ThreadExecuting = True  'keeps control in loop until MLP finished
        Proc1.Start()
        Dim frmProgress As New Progress
        frmProgress.Owner = Me
        ' The form is disabled while the worker runs. It is re-enabled on both paths below, but
        ' only when CommonAtt.LoadFlag is True.
        Call disableForm()

        ' ShowProgress is set by the worker once it knows how much work there is. The progress
        ' window is not shown before that, and the 5 ms sleep keeps this wait from spinning at
        ' full speed.
        Do Until ShowProgress    'wait until filecount is figured out
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
        frmProgress.Show()
        Dim t As New Timer
        Call SetupProgressLogo(frmProgress, t)
        t.Start()
        ' The worker's progress value and two status lines are copied into the progress window
        ' until it clears ThreadExecuting. DoEvents lets the window repaint and lets a cancel
        ' request be handled meanwhile.
        Do Until ThreadExecuting = False
            frmProgress.ProgressBar1.Value = ProgVal
            frmProgress.Label1.Text = UpperLabel
            frmProgress.Label2.Text = LowerLabel
            Application.DoEvents()
        Loop
        t.Stop()
        ' ShowProgress is reset, so the next import waits again for its own worker to signal.
        ShowProgress = False
        frmProgress.Close()
        Me.Refresh()

        ' On cancel, the worker is aborted, the menu is re-enabled, and the cancelled flag is
        ' cleared for the next run. None of the refresh steps below run on this path.
        If cancelled Then
            Proc1.Abort()
            MenuItem1.Enabled = True
            If CommonAtt.LoadFlag = True Then
                'finished loading  - if are tank data enable everything
                Call enableForm(False)
            End If
            cancelled = False
        Else    'execute the below as normal
            ' On success, the views are rebuilt in this order: compare view closed, profile text,
            ' main picture, combos and tank data, then form enabled.
            CloseTankCompare()
            setProfileText()
            Dim settmpGraphicData As New FillGraphicData
            settmpGraphicData.FillControl(PictureBox1, True, False, False)
            Dim settmp As New EditData
            Try
                settmp.FillRowComboEditData()
                settmp.FillTankData()
            Catch ex As Exception
            End Try
            If CommonAtt.LoadFlag = True Then
                'finished loading  - if are tank data enable everything
                Call enableForm(False)
            End If

            MLP_loaded = True   'return true
            Me.Refresh()
            Me.Update()
            Try
                ' The inner diameter is reset to 0, and TextBox3 is updated to match it.
                CommonAtt.InnerDiameter = 0
                TextBox3.Text = 0
            Catch ex As Exception

            End Try
            Dim settmpDefect As New DefectRectangles
            ' Defect blobs are recomputed for every plate and annular, so imported defects are
            ' included before the tank view and thumbnail are redrawn.
            settmpDefect.GetDefectBlobs_All_Plates_and_Annulars(True)
            Try
                ResetTankView()
            Catch ex As Exception

            End Try
            Try
                Call DrawThumbnail()
            Catch ex As Exception

            End Try
            ' A full garbage collection runs after the import to release the temporary import and
            ' drawing objects.
            GC.Collect()
            ' The log is displayed only when the worker reported success. Otherwise the user sees
            ' no log window.
            If import_successful = True Then
                import_messages.write_to_log("Import of available data successful")
                import_messages.Display_Log()
            End If
        End If
        Return MLP_loaded
    End Function

    ''' <summary>
    ''' Does the same as ImportAdditionalVSProcess, but the worker thread runs importAddition3D. It
    ''' shares the same flags, so the two imports must not run at the same time.
    ''' </summary>
    Public Function ImportAdditional3DProcess() As Boolean
        cancelled = False

        Dim MLP_loaded As Boolean   'return variable

        Dim Proc1 As New System.Threading.Thread(AddressOf importAddition3D)   'start the import running on a thread object
        Dim import_messages As New Import_logg
        import_messages.clear_Log()  'clear the log of any old stuff
        import_messages.write_to_log("Importing additional data") 'write log first line

        import_successful = False
        Proc1.Priority = Threading.ThreadPriority.Normal
        ThreadExecuting = True  'keeps control in loop until MLP finished
        Proc1.Start()
        Dim frmProgress As New Progress
        frmProgress.Owner = Me
        Call disableForm()

        ' The worker sets ShowProgress when the progress window may be shown. Until then this
        ' thread only pumps messages.
        Do Until ShowProgress    'wait until filecount is figured out
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
        frmProgress.Show()
        Dim t As New Timer
        Call SetupProgressLogo(frmProgress, t)
        t.Start()
        ' The progress window is updated from the shared fields until the worker clears
        ' ThreadExecuting.
        Do Until ThreadExecuting = False
            frmProgress.ProgressBar1.Value = ProgVal
            frmProgress.Label1.Text = UpperLabel
            frmProgress.Label2.Text = LowerLabel
            Application.DoEvents()
        Loop
        t.Stop()
        ShowProgress = False
        frmProgress.Close()
        Me.Refresh()

        ' A cancelled import aborts the worker and skips all refreshing. MLP_loaded stays False.
        If cancelled Then
            Proc1.Abort()
            MenuItem1.Enabled = True
            If CommonAtt.LoadFlag = True Then
                'finished loading  - if are tank data enable everything
                Call enableForm(False)
            End If
            cancelled = False
        Else    'execute the below as normal
            CloseTankCompare()
            setProfileText()
            Dim settmpGraphicData As New FillGraphicData
            settmpGraphicData.FillControl(PictureBox1, True, False, False)
            Dim settmp As New EditData
            Try
                settmp.FillRowComboEditData()
                settmp.FillTankData()
            Catch ex As Exception
            End Try
            If CommonAtt.LoadFlag = True Then
                'finished loading  - if are tank data enable everything
                Call enableForm(False)
            End If

            MLP_loaded = True   'return true
            Me.Refresh()
            Me.Update()
            Try
                ' As in the VS import, the inner diameter and TextBox3 are reset after new data is
                ' added.
                CommonAtt.InnerDiameter = 0
                TextBox3.Text = 0
            Catch ex As Exception

            End Try
            Dim settmpDefect As New DefectRectangles
            ' Defects are recomputed for all plates and annulars, including the newly imported
            ' ones.
            settmpDefect.GetDefectBlobs_All_Plates_and_Annulars(True)
            Try
                ResetTankView()
            Catch ex As Exception

            End Try
            Try
                Call DrawThumbnail()
            Catch ex As Exception

            End Try
            GC.Collect()
            If import_successful = True Then
                import_messages.write_to_log("Import of available data successful")
                import_messages.Display_Log()
            End If
        End If
        Return MLP_loaded
    End Function

    Private Sub Panel33_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel33.Paint

    End Sub

    Private Sub PictureBox10_DockChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox10.DockChanged

    End Sub


    ''' <summary>
    ''' Rescales the annular drawing in PictureBox10 from the zoom track bar. The value is divided
    ''' by 10, so for example 25 gives a scale of 2.5.
    ''' </summary>
    Private Sub TrackBar22_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar22.Scroll
        Try

            'This redraws the annular plate with the zooming (changing the defect locations on the same screen
            Dim val As Double = TrackBar22.Value / 10

            CommonAtt.AnnularScale = val

            Dim settmp As New DrawAnnulars
            Dim g As Graphics = PictureBox10.CreateGraphics
            With CommonAtt
                CommonAtt.AnnularIndex = ComboBox9.SelectedIndex
                ' The current pan position is saved and zeroed during DrawAnnular, so the annular
                ' is drawn from the origin. The pan is then restored for later mouse handling.
                Dim tempX As Double = CommonAtt.AnnularViewX
                Dim tempY As Double = CommonAtt.AnnularViewY

                CommonAtt.AnnularViewX = 0
                CommonAtt.AnnularViewY = 0
                ' The drawn bitmap is cloned into Image, and that is cloned again into
                ' BackgroundImage, so the two properties hold separate bitmaps.
                PictureBox10.Image = settmp.DrawAnnular(PictureBox10, TrackBar22.Value / 10, CommonAtt.AnnularIndex, True, False).Clone
                PictureBox10.BackgroundImage = PictureBox10.Image.Clone
                PictureBox10.Update()
                CommonAtt.AnnularViewX = tempX
                CommonAtt.AnnularViewY = tempY

                PictureBox10.Update()
            End With
            g.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets SnapTo_button_pressed so the next plate selected becomes the snap target. The button is
    ''' disabled and its text shows the instruction while the flag is set.
    ''' </summary>
    Private Sub Button64_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button64.Click
        SnapTo_button_pressed = True
        Button64.Text = "Select plate you want other plates to snap to"
        Button64.Enabled = False
    End Sub

    ''' <summary>
    ''' Stores the snap setting and redraws the layout, so the preview reflects it at once. Drawing
    ''' errors are ignored.
    ''' </summary>
    Private Sub CheckBox19_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox19.CheckedChanged
        CommonAtt.Snap = CheckBox19.Checked
        Try
            Dim settmp As New PlateLayout
            settmp.DrawLayout(LayoutPic, False)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only the checked radio button writes Select_Plate_Move_Method. The handler also fires for
    ''' the button being unchecked, and both events redraw the layout.
    ''' </summary>
    Private Sub RadioButton29_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton29.CheckedChanged
        If RadioButton29.Checked = True Then
            CommonAtt.Select_Plate_Move_Method = 0
            ' Panel47 is enabled only for move method 0. Methods 1 to 3 disable it.
            Panel47.Enabled = True
        End If
        Try
            Dim settmp As New PlateLayout
            settmp.DrawLayout(LayoutPic, False)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RadioButton28_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton28.CheckedChanged
        If RadioButton28.Checked = True Then
            ' Move method 1 disables Panel47 before the layout is redrawn.
            CommonAtt.Select_Plate_Move_Method = 1
            Panel47.Enabled = False
        End If
        Try
            Dim settmp As New PlateLayout
            settmp.DrawLayout(LayoutPic, False)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RadioButton30_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton30.CheckedChanged
        If RadioButton30.Checked = True Then
            ' Move method 2, with Panel47 disabled.
            CommonAtt.Select_Plate_Move_Method = 2
            Panel47.Enabled = False
        End If
        Try
            Dim settmp As New PlateLayout
            settmp.DrawLayout(LayoutPic, False)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RadioButton31_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton31.CheckedChanged
        If RadioButton31.Checked = True Then
            ' Move method 3, with Panel47 disabled.
            CommonAtt.Select_Plate_Move_Method = 3
            Panel47.Enabled = False
        End If
        Try
            Dim settmp As New PlateLayout
            settmp.DrawLayout(LayoutPic, False)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CheckBox20_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox20.CheckedChanged
        ' Stores whether top sides snap, then redraws the layout with the new setting.
        CommonAtt.Snap_top_sides = CheckBox20.Checked
        Try
            Dim settmp As New PlateLayout
            settmp.DrawLayout(LayoutPic, False)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CheckBox21_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox21.CheckedChanged
        ' Stores whether left sides snap, then redraws the layout with the new setting.
        CommonAtt.Snap_left_sides = CheckBox21.Checked
        Try
            Dim settmp As New PlateLayout
            settmp.DrawLayout(LayoutPic, False)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub StatusBar1_PanelClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.StatusBarPanelClickEventArgs) Handles StatusBar1.PanelClick

    End Sub

    Private Sub LayoutPic_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayoutPic.MouseEnter

    End Sub

    Private Sub TrackBar18_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrackBar18.MouseDown

    End Sub

    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

    End Sub

    Private Sub Panel10_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel10.Paint

    End Sub

    Private Sub ContextEditMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextEditMenu.Popup

    End Sub

    Private Sub ComboBox1_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.Validated

    End Sub

    ''' <summary>
    ''' After the user confirms, deletes the annular defect selected in EditData.EditDataTemp. The
    ''' defect stays in DefectArr, but its loss, channel and distance are set to zero.
    ''' </summary>
    Private Sub MenuItem65_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem65.Click
        'This is a defect and needs to be deleted
        Try
            Dim settmpEdit As New EditData
            Dim answer As String
            Dim response As DialogResult
            With EditData.EditDataTemp
                answer = "Are you sure you wish to delete the discontinuity with loss of " & .Loss & " ?"
                ' MsgBox returns a MsgBoxResult. Its Yes and No values are equal to those of
                ' DialogResult, so the Select Case below matches them.
                response = MsgBox(answer, MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.Critical, "Delete discontinuity")
            End With

            Select Case response
                Case DialogResult.Yes
                    Dim settmpLossStats As New EditDataStats
                    ' The loss is read before it is zeroed, because AddStats needs the old value
                    ' to adjust the statistics.
                    Dim LossChange As Integer = TankData.Annular_tracks.Annular(CommonAtt.AnnularIndex).Annular_track(EditData.EditDataTemp.TrackLoop).DefectArr(EditData.EditDataTemp.DefectLoop).Loss
                    settmpLossStats.AddStats(True, LossChange, EditData.EditDataTemp.Row, EditData.EditDataTemp.Plate, EditData.EditDataTemp.Track, False)
                    TankData.Annular_tracks.Annular(CommonAtt.AnnularIndex).Annular_track(EditData.EditDataTemp.TrackLoop).DefectArr(EditData.EditDataTemp.DefectLoop).Loss = 0
                    TankData.Annular_tracks.Annular(CommonAtt.AnnularIndex).Annular_track(EditData.EditDataTemp.TrackLoop).DefectArr(EditData.EditDataTemp.DefectLoop).Channel = 0
                    TankData.Annular_tracks.Annular(CommonAtt.AnnularIndex).Annular_track(EditData.EditDataTemp.TrackLoop).DefectArr(EditData.EditDataTemp.DefectLoop).Distance = 0

                    'Fill combo defect box / grid:
                    settmpEdit.FillAnnularComboEditData(False)

                    Dim g As System.Drawing.Graphics = PictureBox10.CreateGraphics
                    ' The annular is redrawn after the combo refill, so the zeroed defect no
                    ' longer appears.
                    DrawAnnular(g, PictureBox10, True)
                    g.Dispose()

                Case DialogResult.No
                    Exit Sub
            End Select

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Opens the defect edit panel for an existing defect under the mouse. Delete_defect is True
    ''' while EditDefectMouseTrack fills EditDataTemp and reset before the handler ends.
    ''' </summary>
    Private Sub MenuItem66_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem66.Click
        Try
            GroupBox9.Enabled = True
            Delete_defect = True
            EditDefectClicked = True
            ' Button9 is clicked only when GroupBox9 is collapsed, since the click appears to
            ' toggle it.
            If GB9Expanded Then
            Else
                Button9.PerformClick()
            End If
            ' The X and Y boxes are disabled, so an existing defect's position is shown but cannot
            ' be typed over.
            TextBox9.Enabled = False
            TextBox10.Enabled = False

            Dim settmpEdit As New EditData
            settmpEdit.EditDefectMouseTrack()
            TextBox9.Text = Measure_Display(EditData.XEditCoor)
            TextBox10.Text = Measure_Display(EditData.YEditCoor)
            SetTrackChannelDistance(EditData.EditDataTemp.Track, EditData.EditDataTemp.IsTransverse, EditData.EditDataTemp.Channel, EditData.EditDataTemp.Distance)
            TextBox8.Text = EditData.EditDataTemp.Loss
            ' A defect with no stored type shows a default type name that depends on
            ' CommonAtt.MachineUsed.
            If EditData.EditDataTemp.Type = "" Then
                If CommonAtt.MachineUsed = MachineType.FM3D Then
                    ComboBox8.Text = "Floormap 3D"
                Else
                    ComboBox8.Text = "Floormap VS"
                End If
            Else
                ComboBox8.Text = EditData.EditDataTemp.Type
            End If

            SetSurfaceOrigin(EditData.EditDataTemp.SurfaceOrigin)
            Delete_defect = False
        Catch ex As Exception
        End Try
        ' Panel65 is hidden outside the Try, so it closes even when filling the panel failed.
        Panel65.Visible = False
    End Sub

    ''' <summary>
    ''' Opens the defect edit panel to add a new defect at the mouse position. X and Y stay
    ''' editable, loss starts at 0, and the type is the combo item at index 2.
    ''' </summary>
    Private Sub MenuItem67_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem67.Click
        Delete_defect = False
        Try
            GroupBox9.Enabled = True
            EditDefectClicked = False
            If GB9Expanded Then
            Else
                Button9.PerformClick()
            End If
            TextBox9.Enabled = True
            TextBox10.Enabled = True
            Dim settmpEdit As New EditData
            settmpEdit.EditDefectMouseTrack()
            TextBox9.Text = Measure_Display(EditData.XEditCoor)
            TextBox10.Text = Measure_Display(EditData.YEditCoor)
            ' The clicked X and Y are converted to a track, channel and distance on the annular,
            ' so SetTrackChannelDistance shows where the new defect would go.
            settmpEdit.XYtoANNULARTrackDistance(EditData.XEditCoor, EditData.YEditCoor)
            SetTrackChannelDistance(EditData.EditDataTemp.Track, EditData.EditDataTemp.IsTransverse, EditData.EditDataTemp.Channel, EditData.EditDataTemp.Distance)
            TextBox8.Text = 0
            ComboBox8.Text = ComboBox8.Items.Item(2)
        Catch ex As Exception
        End Try
        Delete_defect = False
        Panel65.Visible = False
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub ContextEditAnnular_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextEditAnnular.Popup

    End Sub

    ''' <summary>
    ''' Switches the statistics view to annulars and fills ComboBox12 with their numbers.
    ''' ComboFillInProgress is True for the whole refill and reset at the end, even when an
    ''' exception was caught inside.
    ''' </summary>
    Private Sub RadioButton32_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton32.CheckedChanged
        ComboFillInProgress = True
        If CommonAtt.LoadFlag Then
            Panel27.Enabled = False
            Panel27.Update()
            Try
                ' Panel51 is enabled only when annular track data exists. Panel27 is disabled
                ' whenever a tank is loaded.
                If TankData.Annular_tracks.Annular.Length <> 0 Then
                    Panel51.Enabled = True
                    Panel51.Update()
                    If RadioButton32.Checked = True Then
                        Try
                            ComboBox12.Items.Clear()
                        Catch ex As Exception
                        End Try
                        Dim settmp As New Statistics
                        settmp.STATSFillAnnularCombo()
                        ' The combo text holds a 1-based annular number. Only an
                        ' ApplicationException from ShowAnnular is caught here, and any other
                        ' failure falls through to the outer Catch.
                        Dim AnnularNumber As Integer = Convert.ToInt32(ComboBox12.Text)
                        Try
                            settmp.ShowAnnular(PictureBox8, AnnularNumber)
                        Catch ex As ApplicationException
                        End Try
                    End If
                End If
            Catch ex As Exception
            End Try
        End If
        ComboFillInProgress = False
    End Sub

    Private Sub ComboBox12_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox12.SelectedIndexChanged

    End Sub

    Private Sub ComboBox12_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox12.SelectionChangeCommitted
        ' The combo index is 0-based, and ShowAnnular takes the 1-based annular number, so index 0
        ' shows annular 1.
        Dim iloop As Integer = ComboBox12.SelectedIndex + 1
        Try
            Dim settmp As New Statistics
            settmp.ShowAnnular(PictureBox8, iloop)
        Catch ex As ApplicationException
        End Try
    End Sub

    Private Sub PictureBox13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox13.Click

    End Sub

    Private Sub PictureBox12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox12.Click
    End Sub

    ''' <summary>
    ''' Comments can be edited only on areas that were not scanned. Otherwise the comment panel is
    ''' expanded and loaded with the existing text found through the Comment_Row, Comment_Plate,
    ''' Comment_Track and Comment_NotID indices.
    ''' </summary>
    Private Sub MenuItem68_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem68.Click
        If Comment_onPlate = True Then
            Try
                MsgBox("Can only add comment to non scanned area", MsgBoxStyle.Exclamation, "Contoso Inspection Mapping System")
            Catch ex As Exception
                TextBox30.Text = ""
            End Try
        Else
            Button47.Enabled = True
            GroupBox26.Enabled = True
            If GB26Expanded Then
            Else
                Button47.PerformClick()
            End If
            TextBox30.Text = TankData.NotComments.Row(Comment_Row).Plates(Comment_Plate).Track(Comment_Track).NotsArr(Comment_NotID).Comment
        End If
    End Sub

    Private Sub TabControl1_Selecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles TabControl1.Selecting
    End Sub

    ''' <summary>
    ''' Shows the annular chosen in ComboBox13 in the plate view. It resets zoom and pan, records
    ''' the choice, and redraws.
    ''' </summary>
    Private Sub ComboBox13_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox13.SelectedIndexChanged
        Try
            'First we need to disable the patch plate user entering in a patch plate width / height from clicking the 3 points
            DisablePatchPlateWidthHeight()

            Dim settmpAnnularVal As String
            ' Zoom goes back to PlateZoomDefault, and the scale is the track bar value divided by
            ' 10, as in the other zoom handlers.
            TrackBar12.Value = PlateZoomDefault
            CommonAtt.AnnularScale = TrackBar12.Value / 10

            CommonAtt.AnnularViewX = 0
            CommonAtt.AnnularViewY = 0
            settmpAnnularVal = ComboBox13.Text
            Dim AnnularVal As Integer = Convert.ToInt32(settmpAnnularVal)
            ' The combo text is 1-based. For example, "3" gives CurrentAnnular 3 and AnnularIndex
            ' 2, and AnnularIndexLock keeps a copy of that index.
            CommonAtt.CurrentAnnular = AnnularVal
            CommonAtt.AnnularIndex = AnnularVal - 1
            CommonAtt.AnnularIndexLock = CommonAtt.AnnularIndex
            ' The defect list is rebuilt with a wait cursor only when it is visible.
            If Panel_DefectList.Visible = True Then
                Cursor.Current = Cursors.WaitCursor
                ShowList(True)
                Cursor.Current = Cursors.Default
            Else
                ShowList(False)
            End If


            Dim settmp As New DrawAnnulars
            ' The drawing is stored in PLATEBMP and a second clone is shown in PictureBox3, so the
            ' stored bitmap and the displayed one are separate objects.
            CommonAttributes.PLATEBMP = settmp.DrawAnnular(PictureBox3, CommonAtt.AnnularScale, CommonAtt.AnnularIndex, False, False).Clone
            UpdatePlateViewAnnularInformation()
            PictureBox3.Image = CommonAttributes.PLATEBMP.Clone
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ComboBox5_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.DropDown
        SetRangeForDatum()
    End Sub

    ''' <summary>
    ''' Rebuilds the datum corner choices each time the list drops down, so they match the current
    ''' view. Annular plates offer only the two bottom corners, and other plates offer all four. The
    ''' list is cleared first, so repeated drops add no duplicates.
    ''' </summary>
    Public Sub SetRangeForDatum()
        If CommonAtt.DrawAnnularPlate = True Then
            ComboBox5.Items.Clear()
            ComboBox5.Items.AddRange(New Object() {"Bottom - Left", "Bottom - Right"})
        Else
            ComboBox5.Items.Clear()
            ComboBox5.Items.AddRange(New Object() {"Top - Left", "Top - Right", "Bottom - Left", "Bottom - Right"})
        End If
    End Sub

    Private Sub Button65_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button65.Click
        Toggle_defectArea()
    End Sub

    Private Sub Button67_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button67.Click
        ' The window type is stored in CommonAtt before the toggle, so other code that reads
        ' CommonAtt sees which window is open.
        CommonAtt.SurfaceOrigin_WindowType = EditSurface.DefectChange_WindowOption.ProveUp
        Toggle_SurfaceOriginArea(CommonAtt.SurfaceOrigin_WindowType)
    End Sub

    Private Sub Button66_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button66.Click
        ' Same as the prove-up button, but selects the surface origin window.
        CommonAtt.SurfaceOrigin_WindowType = EditSurface.DefectChange_WindowOption.SurfaceOrigin
        Toggle_SurfaceOriginArea(CommonAtt.SurfaceOrigin_WindowType)
    End Sub

End Class
