' Handles annular plate defects, the annular layout choice and test data loading for the main
' form. Defect polygons drawn on PictureBox10 are saved after the Annular_Polygon dialog closes.
' They go into the current annular plate's Poly list or into the edited plate's DefectPoly(0)
' list, and an annular plate's condition is then reset to its worst loss. The annular layout radio
' buttons switch the enabled controls through ChangeAnnular, carrying the annular plate count
' between layouts in AnnularNumberTemp and PrevAnnularType. The test example loads on a worker
' thread while the UI thread polls shared progress values, then refreshes the views and reapplies
' the layout.
Imports System.IO
Imports System.Math
Imports System.Threading
Imports Newtonsoft
Imports Newtonsoft.Json

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Name of the annular layout radio button chosen last (RadioButton21, 22 or 23).
    ''' </summary>
    Private PrevAnnularType As String

#Region " Annular Plate Defect "
    ''' <summary>
    ''' Finishes a polygon: checks the point count, drops the first stored point, shows the
    ''' Annular_Polygon dialog, then saves the polygon on an annular plate or on the edited plate
    ''' and redraws.
    ''' </summary>
    Private Sub MenuItem29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem29.Click
        Try
            ' The first entry is dropped below, so 4 entries leave the 3 points the message asks
            ' for.
            If CommonAtt.PolygonPoints.Length < 4 Then
                MessageBox.Show("A minimum of 3 points are needed to create a defect area", "Defect Area", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            Dim i As Integer
            ' Shifts every point down one place, dropping element 0. For example, entries A,B,C,D
            ' become B,C,D once the last slot is cut off by the ReDim.
            For i = 0 To PolygonPoints.Length - 2
                PolygonPoints(i) = PolygonPoints(i + 1)
            Next
            ReDim Preserve PolygonPoints(PolygonPoints.Length - 2)
            ' polyPoints is cut back to one element before the dialog opens.
            ReDim Preserve polyPoints(0)
            NewPolygon = True
            TrackBar22.Enabled = True
            ReDim Preserve polyPoints(0)
            VisibleDisableEditPlateMenu(True)
            Dim OpenAnnular As Annular_Polygon = New Annular_Polygon
            Application.DoEvents()
            OpenAnnular.StartPosition = FormStartPosition.CenterScreen
            ' Modal, so PolyMessage and the Poly values read below are the ones left when the
            ' dialog closed.
            OpenAnnular.ShowDialog(Forms.FormParent)
            MenuItem72.Text = "Add Single discontinuity"
            If (CommonAtt.DrawAnnularPlate = True) Then
                ' On Cancel the points are zeroed in place and nothing is saved, though the array
                ' keeps its length.
                If (PolyMessage = Windows.Forms.DialogResult.Cancel) Then
                    Array.Clear(CommonAtt.PolygonPoints, 0, CommonAtt.PolygonPoints.Length)
                Else
                    With CommonAtt
                        Try
                            ' Grows Poly by one slot for the new defect. If Poly is Nothing,
                            ' reading Length throws and the Catch creates two slots, leaving index
                            ' 0 empty and putting the first defect at index 1.
                            ReDim Preserve Tank.Annular.r(AnnularIndex).Poly(Tank.Annular.r(AnnularIndex).Poly.Length)
                        Catch ex As Exception
                            ReDim Preserve Tank.Annular.r(AnnularIndex).Poly(1)
                        End Try
                        Tank.Annular.r(AnnularIndex).PolyNumber = AnnularIndex + 1
                        ' All four defect values go into the last slot, which the ReDim above has
                        ' just added.
                        Tank.Annular.r(AnnularIndex).Poly(Tank.Annular.r(AnnularIndex).Poly.Length - 1).Poly = PolygonPoints
                        Tank.Annular.r(AnnularIndex).Poly(Tank.Annular.r(AnnularIndex).Poly.Length - 1).Loss = PolyLoss
                        Tank.Annular.r(AnnularIndex).Poly(Tank.Annular.r(AnnularIndex).Poly.Length - 1).Type = PolyString
                        Tank.Annular.r(AnnularIndex).Poly(Tank.Annular.r(AnnularIndex).Poly.Length - 1).SurfaceOrigin = PolySurface
                        ' Must run after the new Loss is stored so the plate condition includes
                        ' it.
                        ConditionAnnularMaximum()
                    End With

                End If
                Panel28.Visible = True
                ' AnnularScale is set from TrackBar22 only while drawing and is put back
                ' afterwards.
                Dim temp As Single = AnnularScale
                AnnularScale = TrackBar22.Value / 10

                NewPolygon = False
                Dim clsDrawAnnulars As New DrawAnnulars
                PictureBox10.Image = clsDrawAnnulars.DrawAnnular(PictureBox10, (TrackBar22.Value / 10), AnnularIndex, True, False).Clone
                ' The background gets its own clone, so later drawing on Image does not change it.
                PictureBox10.BackgroundImage = PictureBox10.Image.Clone
                PictureBox10.Update()
                AnnularScale = temp
            Else
                If (PolyMessage = Windows.Forms.DialogResult.Cancel) Then
                    Array.Clear(CommonAtt.PolygonPoints, 0, CommonAtt.PolygonPoints.Length)
                Else
                    With CommonAtt
                        Try
                            ' Only DefectPoly(0) ever holds polygons here. An existing list grows
                            ' by one, and a missing one is created with two slots in DefectPoly
                            ' and two in its Poly.
                            If Tank.Row(EditRow).Plates(EditPlate).DefectPoly IsNot Nothing Then
                                ReDim Preserve Tank.Row(EditRow).Plates(EditPlate).DefectPoly(0).Poly(TankData.Tank.Row(EditRow).Plates(EditPlate).DefectPoly(0).Poly.Length)
                            Else
                                ReDim Preserve Tank.Row(EditRow).Plates(EditPlate).DefectPoly(1)
                                ReDim Preserve Tank.Row(EditRow).Plates(EditPlate).DefectPoly(0).Poly(1)
                            End If


                        Catch ex As Exception
                            ReDim Preserve Tank.Row(EditRow).Plates(EditPlate).DefectPoly(1)
                            ReDim Preserve Tank.Row(EditRow).Plates(EditPlate).DefectPoly(0).Poly(1)
                        End Try
                        ' Stores the points, loss, type and surface in the newest slot, so the
                        ' first polygon on a fresh list lands at index 1.
                        Tank.Row(EditRow).Plates(EditPlate).DefectPoly(0).Poly(Tank.Row(EditRow).Plates(EditPlate).DefectPoly(0).Poly.Length - 1).Poly = PolygonPoints
                        Tank.Row(EditRow).Plates(EditPlate).DefectPoly(0).Poly(Tank.Row(EditRow).Plates(EditPlate).DefectPoly(0).Poly.Length - 1).Loss = PolyLoss
                        Tank.Row(EditRow).Plates(EditPlate).DefectPoly(0).Poly(Tank.Row(EditRow).Plates(EditPlate).DefectPoly(0).Poly.Length - 1).Type = PolyString
                        Tank.Row(EditRow).Plates(EditPlate).DefectPoly(0).Poly(Tank.Row(EditRow).Plates(EditPlate).DefectPoly(0).Poly.Length - 1).SurfaceOrigin = PolySurface
                    End With
                    Panel28.Visible = True
                    NewPolygon = False
                    RedrawEditPlate()
                    PictureBox10.Update()
                End If

            End If
        Catch ex As Exception

        End Try
        ' These resets run even when the save above failed, because the outer Catch swallows every
        ' exception.
        NewPolygon = False
        PictureBox10.Cursor = Cursors.Default

        MenuItem35.Enabled = True
        GroupBox9.Enabled = True
        TrackBar22.Enabled = True
        Panel28.Visible = True
    End Sub

    ''' <summary>
    ''' Sets the current annular plate's Condition to the largest Loss among its defect polygons.
    ''' For example, losses 0, 20 and 35 give 35. It is called after each add or delete.
    ''' </summary>
    Private Sub ConditionAnnularMaximum()
        ' lastPoly is the highest index. Less than zero (an empty array) gives condition 0.
        ' With the first defect in index 1, indices 0 and 1 are both scanned.
        Dim lastPoly As Integer = TankData.Tank.Annular.r(AnnularIndex).Poly.Length - 1
        Dim max As Integer = 0
        Dim loss As Integer = 0
        Dim i As Integer

        If lastPoly < 0 Then
            max = 0
        Else
            For i = 0 To lastPoly
                loss = TankData.Tank.Annular.r(AnnularIndex).Poly(i).Loss
                If loss > max Then max = loss
            Next i
        End If
        TankData.Tank.Annular.Condition(AnnularIndex) = max
    End Sub

    Private Sub ConditionPlateMaximum()

    End Sub

    ''' <summary>
    ''' Removes the last polygon point and redraws the plate with the remaining points over it.
    ''' </summary>
    Private Sub MenuItem30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem30.Click
        ' With 5 points, PolyNumber is 3, so PolygonPoints keeps 4 points and polyPoints gets 5
        ' slots. The clamp stops PolygonPoints going below one element.
        Dim PolyNumber As Integer = PolygonPoints.Length - 2
        If PolyNumber < 0 Then PolyNumber = 0
        ReDim Preserve PolygonPoints(PolyNumber)
        ReDim Preserve polyPoints(PolyNumber + 1)
        Application.DoEvents()
        If CommonAtt.DrawAnnularPlate = True Then
            RedrawAnnularPlate()
        Else
            RedrawEditPlate()
        End If
        ' The plate image is painted first, because the points are drawn straight onto the control
        ' surface and would otherwise be painted over.
        PictureBox10.Update()
        Dim G As Graphics = PictureBox10.CreateGraphics
        DrawPolyPoints(G)
        G.Dispose()
    End Sub

    ''' <summary>
    ''' Deletes the selected defect polygon from the current annular plate, then recomputes its
    ''' condition and redraws it.
    ''' </summary>
    Private Sub MenuItem31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem31.Click

        Try

            ' Copies the selection indexes into locals once and uses them for the whole delete.
            Dim l_SelectedPoly As Integer = SelectedPoly
            Dim l_SelectedAnnular As Integer = AnnularIndex
            Dim i As Integer
            ' Shifts the later entries down one place. With 4 entries and index 1 selected,
            ' entries 2 and 3 move to 1 and 2, and the ReDim cuts the list to 3.
            For i = l_SelectedPoly To Tank.Annular.r(l_SelectedAnnular).Poly.Length - 2
                Tank.Annular.r(l_SelectedAnnular).Poly(i) = TankData.Tank.Annular.r(l_SelectedAnnular).Poly(i + 1)
            Next
            ' Deleting the only entry leaves an empty array, which ConditionAnnularMaximum turns
            ' into condition 0. If Poly is Nothing, the exception is swallowed and nothing is
            ' redrawn.
            ReDim Preserve Tank.Annular.r(l_SelectedAnnular).Poly(Tank.Annular.r(l_SelectedAnnular).Poly.Length - 2)
            ConditionAnnularMaximum()
            RedrawAnnularPlate()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Redraws the current annular plate on PictureBox10 at the TrackBar22 scale (value / 10), then
    ''' puts back the AnnularScale held before drawing.
    ''' </summary>
    Private Sub RedrawAnnularPlate()
        Dim temp As Single = AnnularScale
        Dim clsDrawAnnulars As New DrawAnnulars
        PictureBox10.Image = clsDrawAnnulars.DrawAnnular(PictureBox10, (TrackBar22.Value / 10), AnnularIndex, True, False).Clone
        PictureBox10.BackgroundImage = PictureBox10.Image.Clone
        AnnularScale = temp
        PictureBox10.Update()
    End Sub
    Private Sub ShowBackground()


    End Sub
#End Region

#Region " Single Defect "

    ''' <summary>
    ''' Starts single defect entry, expanding the group behind Button49 first if it is collapsed.
    ''' </summary>
    Private Sub MenuItem35_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem35.Click
        If GB49Expanded = False Then
            Button49.PerformClick()
        End If
        CommonAtt.SingleDefect = True
        Panel25.Visible = True

        ' When RadioButton20 is checked, the coordinate boxes are filled only if the last edit
        ' mouse position falls inside the annular outline.
        If RadioButton20.Checked Then
            Dim clsDrawAnnulars As New DrawAnnulars
            Dim path As New System.Drawing.Drawing2D.GraphicsPath
            path = clsDrawAnnulars.DrawAnnularPath(path, PictureBox10, True)
            If path.IsVisible(CommonAtt.EditMouse.X, CommonAtt.EditMouse.Y) Then
                TextBox31.Text = Measure_Display(EditData.XEditCoor)
                TextBox32.Text = Measure_Display(EditData.YEditCoor)
            End If
        End If

    End Sub
#End Region

#Region "Plate Select Code "

    ''' <summary>
    ''' Applies the typed angle. Text that does not convert to an integer resets the angle to 0,
    ''' while an empty box is left alone.
    ''' </summary>
    Private Sub DomainUpDown1_SelectedItemChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DomainUpDown1.SelectedItemChanged
        Try
            AngleChanged(Convert.ToInt32(DomainUpDown1.Text))
        Catch ex As Exception
            If DomainUpDown1.Text = "" Then
                Exit Sub
            End If
            ShapeTemp.Angle = 0
            DomainUpDown1.Text = "0"
            AngleChanged(0)
        End Try
    End Sub

    Private Sub Panel35_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel35.Paint

    End Sub


    ''' <summary>
    ''' Shows or hides the centre offset panel and swaps the button caption to match.
    ''' </summary>
    Private Sub Button34_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button34.Click
        If TextBox1.Text <> "0" Or TextBox1.Text <> Nothing Then
            If Panel42.Visible = False Then
                Panel42.Visible = True


                Button34.Text = "Close Offset Adjustment"
                Button34.Update()
            Else
                Panel42.Visible = False

                Button34.Text = "Adjust Centre Offset "
                Button34.Update()
            End If


        End If



    End Sub

#End Region




    ''' <summary>
    ''' AboutSplash is set before the modal Splash dialog opens, so the flag is already set while it
    ''' runs.
    ''' </summary>
    Public Sub ShowAbout()
        Dim AboutDlg As New Splash

        CommonAtt.AboutSplash = True
        AboutDlg.ShowDialog(Forms.FormParent)
    End Sub

    Private Sub MenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem12.Click, AboutToolStripMenuItem.Click
        ShowAbout()

    End Sub
    ''' <summary>
    ''' Opens the reporting manual PDF from the Documentation folder beside the executable through
    ''' the shell. Any failure, such as no PDF viewer, shows a message.
    ''' </summary>
    Public Sub ShowDocumentation()
        Try
            Dim p As New Process

            p.Start(Directory.GetParent(System.Reflection.Assembly.GetExecutingAssembly().Location).FullName & "\Documentation\Floormap Reporting Manual.pdf")
        Catch ex As Exception
            MsgBox("Cannot Start Adobe Acrobat, please install to view documentation", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Documentation Error")
        End Try
    End Sub


    Private Sub MenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem13.Click, FloormapDocumentationToolStripMenuItem.Click
        ShowDocumentation()
    End Sub

    ''' <summary>
    ''' Starts a browser process with the vendor site as its argument and shows a message if it
    ''' cannot start.
    ''' </summary>
    Public Sub VisitWebsite()
        Try

            Dim processStart As New Process()
            processStart.StartInfo.FileName = "IEXPLORE.EXE"
            processStart.StartInfo.Arguments = "www.vendor-site.example"
            processStart.Start()

        Catch
            MsgBox("Cannot Start Microsoft Internet Explorer", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Documentation Error")
        End Try
    End Sub

    Private Sub MenuItem36_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem36.Click, VisitMilabexUKLTDWebsiteVisitMilabexUKLTDWebsiteToolStripMenuItem.Click
        VisitWebsite()
    End Sub

    Private Sub RadioButton21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton21.Click
        ChangeAnnular()
    End Sub

    Private Sub RadioButton22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton22.Click
        ChangeAnnular()
    End Sub

    Private Sub RadioButton23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton23.Click
        ChangeAnnular()
    End Sub

    ''' <summary>
    ''' Switches the annular layout for the checked radio button. RadioButton21 enables the annular
    ''' plate controls, RadioButton23 turns most of them off with plates kept above, and
    ''' RadioButton22 does the same with plates not above. It does nothing until LoadFlag is set.
    ''' </summary>
    Public Sub ChangeAnnular()

        If LoadFlag Then
            If RadioButton21.Checked Then
                AppruancesCheck = True
                Label147.Enabled = True
                ComboBox13.Enabled = True
                RadioButton20.Enabled = True
                GroupBox28.Enabled = True
                RadioButton19.Enabled = True
                GroupBox29.Enabled = True

                ' Restores the plate count saved when another layout was chosen. For example, 8
                ' plates, then RadioButton23, then RadioButton21 again gives back 8.
                TextBox1.Text = AnnularNumberTemp
                Tank.Annular.NoOfPlates = AnnularNumberTemp
                Tank.Annular.IsPlateAbove = True
                Panel24.Enabled = True
                TrackBar6.Enabled = True
                Button23.Enabled = True
                Label26.Enabled = True
                Panel41.Enabled = True
                Panel34.Enabled = True
                Button34.Enabled = True
                Label121.Enabled = True
                TextBox3.Enabled = True
                TextBox1.Enabled = True
                TextBox2.Enabled = True
                TrackBar6.Enabled = True
                Label121.Enabled = True
                Button27.Enabled = True
                Label26.Enabled = True
                Label25.Enabled = True
                Label27.Enabled = True
                Panel46.Enabled = True
                Panel51.Enabled = True
                RadioButton32.Enabled = True
                PrevAnnularType = "RadioButton21"

            ElseIf RadioButton23.Checked Then
                AppruancesCheck = False
                CommonAtt.DrawAnnularPlate = False
                Label147.Enabled = False
                ComboBox13.Enabled = False
                RadioButton20.Enabled = False
                GroupBox28.Enabled = False
                RadioButton19.Enabled = True
                GroupBox29.Enabled = True
                ' Coming from RadioButton21, the current plate count is saved. Text that cannot
                ' convert gives 3. From any other layout, a saved count below 3 is raised to 3.
                If PrevAnnularType = "RadioButton21" Then
                    Try
                        AnnularNumberTemp = TextBox1.Text
                    Catch ex As Exception
                        AnnularNumberTemp = 3
                    End Try
                Else
                    If AnnularNumberTemp < 3 Then
                        AnnularNumberTemp = 3
                    End If
                End If

                ' TextBox1 shows 0 while this layout is active, and the real count waits in
                ' AnnularNumberTemp.
                TextBox1.Text = 0
                Tank.Annular.IsPlateAbove = True
                TrackBar6.Enabled = False
                Button23.Enabled = False
                Label26.Enabled = False
                Panel41.Enabled = False
                TextBox3.Enabled = True
                TextBox1.Enabled = False
                TextBox2.Enabled = False
                TrackBar6.Enabled = False
                Label121.Enabled = False
                Button27.Enabled = True
                Label25.Enabled = False
                Label27.Enabled = False
                Button34.Enabled = False
                Panel42.Visible = False
                Panel34.Enabled = False
                Label121.Enabled = False
                Panel46.Enabled = False
                Label26.Enabled = False
                Panel51.Enabled = False
                RadioButton32.Enabled = False
                PrevAnnularType = "RadioButton23"
            ElseIf RadioButton22.Checked Then

                CommonAtt.DrawAnnularPlate = False
                AppruancesCheck = True
                Label147.Enabled = False
                ComboBox13.Enabled = False
                RadioButton20.Enabled = False
                GroupBox28.Enabled = False
                RadioButton19.Enabled = True
                GroupBox29.Enabled = True

                ' Same saving of the plate count as in the RadioButton23 branch above.
                If PrevAnnularType = "RadioButton21" Then
                    Try
                        AnnularNumberTemp = TextBox1.Text
                    Catch ex As Exception
                        AnnularNumberTemp = 3
                    End Try
                Else
                    If AnnularNumberTemp < 3 Then
                        AnnularNumberTemp = 3
                    End If
                End If
                ' Runs with True before TextBox1 is set to 0. All branches then run it again with
                ' False at the end.
                AnnularSettingsApply(annular_ring_number, True)
                TextBox1.Text = 0

                Tank.Annular.IsPlateAbove = False
                TrackBar6.Enabled = False
                Button23.Enabled = False
                Label26.Enabled = False
                Panel41.Enabled = True
                Panel34.Enabled = False
                Button34.Enabled = True
                Label121.Enabled = False
                Panel24.Enabled = True
                Panel51.Enabled = False
                RadioButton32.Enabled = False

                TextBox3.Enabled = True
                TextBox1.Enabled = False
                TextBox2.Enabled = False
                TrackBar6.Enabled = False
                Label121.Enabled = False
                Button27.Enabled = True
                Label26.Enabled = True
                Label25.Enabled = False
                Label27.Enabled = False
                Panel46.Enabled = False
                Label26.Enabled = False
                PrevAnnularType = "RadioButton22"
            End If

            Me.Update()
            AnnularSettingsApply(annular_ring_number, False)
        End If


    End Sub

    Private Sub MenuItem37_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem37.Click, LoadTestExampleToolStripMenuItem.Click
        LoadTestExample()
    End Sub
    ''' <summary>
    ''' Loads the test tank: resets zoom and north, runs the load on a worker thread while this
    ''' thread shows progress, then fills the views and reapplies the annular layout.
    ''' </summary>
    Public Sub LoadTestExample()

        ' Only when CheckLoaded returns True are the settings reset and the load started.
        If CheckLoaded() = True Then
            Forms.FormParent.ApplyVS2iSettings()
            AnnularPatches = New AnnularNumber
            TrackBar1.Value = PlateZoomDefault
            ZoomFactor = PlateZoomDefault / 10
            ' North is reset to 180 and the trackbar moved to match.
            NorthAngle = 180
            TrackBar19.Value = NorthAngle
            Me.Cursor = Cursors.WaitCursor
            ThreadExecuting = True
            TabControl1.SelectTab("Tank_View")
            DisableAddComments()
            disableForm()
            ' TestLoad runs off the UI thread. This thread keeps the form responsive by polling
            ' below.
            Dim ThreadLoad As New Thread(AddressOf TestLoad)
            ThreadLoad.Start()

            Dim ProgressMonitor As New Progress
            ProgressMonitor.Owner = Me
            ProgressMonitor.BringToFront()
            ProgressMonitor.Show()
            ' Every 15 ms, copies the shared ProgVal, UpperLabel and LowerLabel into the progress
            ' form and pumps messages, until ThreadExecuting is cleared. Errors while updating,
            ' such as a value outside the bar range, are ignored.
            While ThreadExecuting
                Try
                    ProgressMonitor.ProgressBar1.Value = ProgVal
                    ProgressMonitor.Label1.Text = UpperLabel

                    ProgressMonitor.Label2.Text = LowerLabel
                    ProgressMonitor.Update()
                    Application.DoEvents()
                    Thread.Sleep(15)
                Catch ex As Exception
                End Try
            End While
            ProgressMonitor.Close()

            FillAnnularComboBoxPlateView(True)
            CommonAtt.DrawAnnularPlate = False
        End If

        ' Runs only when Success is set, so the views are filled only after a successful load.
        If Success Then
            enableForm(False)
            ReInitialiseTankNumbering()
            ' The Edit Data row and plate boxes, as LoadProcess fills them after a load.
            Dim ed As New EditData
            ed.FillRowComboEditData()
            ed.FillTankData()
            Try
                ' Both surfaces are selected and drawn. Drawing failures are ignored so the rest
                ' of the set-up still runs.
                CurrentSurface_3D = SurfaceType.Both
                DrawTankSelectedSide(CurrentSurface_3D)
                DisplaySelectedSurface()
            Catch ex As Exception
            End Try
            SetNorthIndicatorText()
            ' Set before ChangeAnnular below, which does nothing while LoadFlag is False.
            LoadFlag = True
            DrawThumbnail()
            HideLogo()

            Application.DoEvents()

        End If
        ' Runs whether or not the load succeeded, relying on whatever LoadFlag holds by then.
        ChangeAnnular()
        ' There is one track entry per annular plate, keeping the loaded tracks. With zero plates the
        ' previous array is kept.
        If TankData.Tank.Annular.NoOfPlates > 0 Then
            ReDim Preserve Annular_tracks.Annular(TankData.Tank.Annular.NoOfPlates - 1)
        End If
        Me.Update()
        CloseTankCompare()
        ClearTankCusotmisation()
        enableForm(False)

    End Sub

    ''' <summary>
    ''' Worker thread body. The cursor reset is posted with BeginInvoke because form controls must
    ''' be changed on the UI thread.
    ''' </summary>
    Private Sub TestLoad()

        Dim LoadTst As New Load
        LoadTst.LoadTESTData()
        Me.BeginInvoke(New MethodInvoker(Sub() Me.Cursor = Cursors.Default))

    End Sub

    Private Sub RadioButton22_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton22.CheckedChanged

    End Sub

    ''' <summary>
    ''' Chooses numbered row and plate labels with raster and custom text off, and redraws the tank
    ''' only once a tank is loaded.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked Then
            Panel53.Visible = True

            Panel55.Visible = True
            RowPlateText = False
            Tank.RowPlateRasterText = False
            Tank.RowPlateNumbering = False
            Tank.RowPlateCUSTOMText = False
            ComboBox15.Text = RowPlateNumberingClass.RowPlateToNumber(CurrRow, CurrPlate)
            If LoadFlag = True Then
                Me.Cursor = Cursors.WaitCursor
                DrawTank()

                Me.Cursor = Cursors.Default
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as RadioButton2 but with raster text on.
    ''' </summary>
    Private Sub RadioButton33_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton33.CheckedChanged
        If RadioButton33.Checked Then
            Panel53.Visible = True

            Panel55.Visible = True
            RowPlateText = False
            Tank.RowPlateRasterText = True
            Tank.RowPlateNumbering = False
            Tank.RowPlateCUSTOMText = False
            ComboBox15.Text = RowPlateNumberingClass.RowPlateToNumber(CurrRow, CurrPlate)
            If LoadFlag = True Then
                Me.Cursor = Cursors.WaitCursor
                DrawTank()

                Me.Cursor = Cursors.Default
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the trackbar position in the first status bar panel while scrolling.
    ''' </summary>
    Private Sub TrackBar17_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar17.Scroll
        StatusBar1.Panels(0).Text = TrackBar17.Value
    End Sub

    ''' <summary>
    ''' Windowed 3D is the opposite of the check state.
    ''' </summary>
    Private Sub CheckBox4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox4.CheckedChanged
        If CheckBox4.Checked Then
            CommonAtt.a3DWindowed = False
        Else
            CommonAtt.a3DWindowed = True
        End If

    End Sub


    ''' <summary>
    ''' Toggles add-patch mode. Leaving it records the annular, row and plate last used, with row
    ''' and plate lowered by one, so row 3 is stored as 2.
    ''' </summary>
    Private Sub Button40_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button40.Click
        If AddPatch = False Then
            AddPatch = True
            Button40.Text = "Cancel Add Patch"
            DisablePatchPlateWidthHeight()

        Else
            AddPatch = False
            Button40.Text = "Add Patch Plate"
            EnablePatchPlateWidthHeight()
            PlatePatch_LastAnnular = CommonAtt.AnnularIndex
            PlatePatch_LastRow = SinglePlateStruct.PlateCoor.Row - 1
            PlatePatch_LastPlate = SinglePlateStruct.PlateCoor.Plate - 1
        End If

    End Sub

    ''' <summary>
    ''' Sets whether patches are shown and redraws PictureBox3 at once, as the annular plate at
    ''' AnnularScale or as the current plate. Drawing errors are ignored.
    ''' </summary>
    Private Sub CheckBox10_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox10.CheckedChanged
        If CheckBox10.Checked = True Then
            ShowPatches = True
        Else
            ShowPatches = False
        End If

        Try
            If CommonAtt.DrawAnnularPlate Then
                Dim clsDrawAnnulars As New DrawAnnulars
                CommonAttributes.PLATEBMP = clsDrawAnnulars.DrawAnnular(PictureBox3, AnnularScale, AnnularIndex, False, False).Clone
                PictureBox3.Image = CommonAttributes.PLATEBMP

            Else
                Dim DrawPlate As New DrawPlate
                DrawPlate.OnlyDraw(PictureBox3)
            End If
        Catch ex As Exception
        End Try


    End Sub

End Class
