' Handles switching between the form's tabs and keyboard entry of custom plate numbers on the Edit
' Data layout. On a tab change, the print menu items are disabled and any in-progress polygon or
' area mode is dropped. The code then branches on the selected tab's caption to redraw the
' matching view. Several branches and ReDrawShapePicture temporarily replace the shared scroll
' offsets, zoom factor or scale to draw at a fixed view, and put them back afterwards. The key
' overrides step a plate sequence counter through the tank and redraw the layout, and Enter opens
' a dialog that writes the plate's custom numbering into TankData. CustomPlateEntry.OutputNotUsed
' gates that dialog so one Enter opens it at most once.
#Region "Imports"

Imports System
Imports System.Drawing.Drawing2D
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports MilaBex

Imports System.Xml.XPath
Imports System.Xml.Serialization

#End Region

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the tank customisation view (ReDrawShapePicture).
    ''' </summary>
    Private FGD_TankCustomisation As New FillGraphicData
    ''' <summary>
    ''' Plate count read when the arrow keys step the custom plate numbering.
    ''' </summary>
    Private NumberofPlatesTemp As Integer

    ''' <summary>
    ''' Copies the current check states into DefectCheck and TextCheck so the Tank View redraw uses
    ''' whatever the two checkboxes show now.
    ''' </summary>
    Private Sub ResetTankViewDrawingAttributes()
        DefectCheck = CheckBox3.CheckState
        TextCheck = CheckBox2.CheckState
    End Sub

    ''' <summary>
    ''' Runs on every tab change, so the shared reset steps come before the Select Case. The print
    ''' items are disabled first, and only the Plate View branch turns them back on, when a printer
    ''' is available.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        MenuItem18.Enabled = False
        PrintCurrentPlateToolStripMenuItem.Enabled = False
        ' A failing title update is swallowed so the tab switch still completes.
        Try
            Set_Title()
        Catch ex As Exception
        End Try
        ' Lets pending window messages run before the status text is cleared and the surface
        ' display is refreshed.
        Application.DoEvents()
        StatusBar1.Panels(2).Text = ""
        DisplaySelectedSurface()

        Me.Update()
        Me.Cursor = Cursors.WaitCursor

        ' Cleared on every switch; only the Plate Comparison branch sets it back to True.
        DrawCompare = False
        Try
            NewPolygon = False
            TrackBar22.Enabled = True
            GroupBox26.Enabled = False
            Button48.Enabled = False
            ' Shrinks the polygon point array to a single element and clears NewPolygon, so a
            ' polygon left half drawn is abandoned when the tab changes.
            ReDim Preserve polyPoints(0)

        Catch ex As Exception

        End Try

        ' If the defect-area or surface-origin area mode is still on, its toggle routine is called
        ' so the mode is not carried into the new tab.
        If deleteArea_Toggle = True Then
            Toggle_defectArea()
        End If
        If SurfaceOriginArea_Toggle = True Then
            Toggle_SurfaceOriginArea(SurfaceOrigin_WindowType)
        End If

        prev_TabControl1_SELECTED_INDEX = TabControl1.SelectedIndex
        Try
            StatusBar1.Panels(2).Text = ""
        Catch ex As Exception
        End Try
        ' Dispatches on the tab caption text, not its index. A tab whose text matches no Case gets
        ' only the final cursor reset.
        Select Case TabControl1.SelectedTab.Text
            Case "Tank View"
                Try
                    ResetTankViewDrawingAttributes()

                    ' A saved tank zoom of zero means none was stored, and the current ZoomFactor
                    ' is kept.
                    If ZoomFactor_Tank_Temp <> 0 Then
                        ZoomFactor = ZoomFactor_Tank_Temp
                    End If
                    Me.Cursor = Cursors.WaitCursor
                    Me.Cursor = Cursors.Default
                    PictureBox1.Cursor = Cursors.Default
                    DrawZoomingMouseUp()
                    Try
                        DrawThumbnail()
                    Catch ex As Exception
                    End Try

                Catch ex As Exception
                End Try
            Case "Plate View"
                Try

                    ' This is the only place the print menu items are re-enabled after the reset
                    ' at the top of the handler.
                    If PrinterAvailable = True Then
                        MenuItem18.Enabled = True
                        PrintCurrentPlateToolStripMenuItem.Enabled = True
                    End If

                    ' With LoadFlag False nothing is drawn in Plate View; only the cursor is
                    ' reset.
                    If LoadFlag = True Then
                        EnableAnnularSelector()
                        ' The defect list panel is hidden when an annular plate is drawn, and
                        ' ShowList further down follows that visibility.
                        If CommonAtt.DrawAnnularPlate = True AndAlso Panel_DefectList.Visible = True Then Panel_DefectList.Visible = False
                        If CommonAtt.DrawAnnularPlate = True Then
                            StatusBar1.Panels(0).Text = "Rendering Annular Plate"
                            DrawAnnularInPlateView()
                            ComboBox13.Text = CurrentAnnular.ToString
                            Panel39.Visible = False
                            Panel40.Visible = True
                            RadioButton6.Enabled = False
                            FillAnnularComboBoxPlateView(False)
                            Panel39.Visible = False
                            Panel40.Visible = True
                            UpdatePlateViewAnnularInformation()
                            ' Row and plate numbers are 1-based, so zero falls back to 1 before
                            ' indexing TankData with CurrRow - 1 and CurrPlate - 1. For example,
                            ' CurrRow 0 becomes 1 and reads Row(0).
                            If CurrRow = 0 Then CurrRow = 1
                            If CurrPlate = 0 Then CurrPlate = 1
                            CurrentRow = CurrRow
                            CurrentPlate = CurrPlate
                            StatusBar1.Update()

                        Else

                            If CurrRow = 0 Then CurrRow = 1
                            If CurrPlate = 0 Then CurrPlate = 1
                            CommonAtt.cell.Row = CurrRow
                            CommonAtt.cell.Plate = CurrPlate

                            If CurrPlate = 0 Then CurrPlate = 1

                            CurrentRow = CurrRow
                            CurrentPlate = CurrPlate
                            EnablePlateControls()
                            Dim PLATECLASS As New a2DPlate

                            If CurrPlate = 0 Then CurrPlate = 1
                            If CurrRow = 0 Then CurrRow = 1
                            Try
                                ' Splits the operator text on spaces. The first word goes to
                                ' Label161 and the last to Label162, so "A B C" gives "A" and "C",
                                ' and a single word fills both. Any error leaves the labels
                                ' unchanged.
                                OperatorEquipment = (TankData.Tank.Row(CurrRow - 1).Plates(CurrPlate - 1).Operator).Split(" ")
                                Label161.Text = OperatorEquipment(0)
                                Label162.Text = OperatorEquipment(OperatorEquipment.Length - 1)
                                Label171.Text = Label161.Text
                                Label170.Text = Label162.Text
                            Catch ex As Exception

                            End Try

                            StatusBar1.Panels(0).Text = "Rendering Plate"

                            ' Plate data is filled and the plate loaded before the maximum defect
                            ' is gathered and the scales and zoom are drawn.
                            FillPlateData(False)

                            PLATECLASS.LoadPlate()

                            GetMaxDefect()

                            Button39.Enabled = True

                            Panel39.Visible = True
                            Panel40.Visible = False
                            RadioButton6.Enabled = True

                            Dim draw As New DrawPlate
                            Try

                                ' Errors while drawing the scale boxes are swallowed so the plate
                                ' zoom and status bar update below still run.
                                draw.DrawHScale(HorScaleBox)
                                draw.DrawVScale(VerScaleBox)

                                HorScaleBox.Update()
                                VerScaleBox.Update()
                            Catch ex As Exception

                            End Try
                            PLATECLASS.Zoom(True)
                            SetRowPlateTextStatusBar(CurrRow, CurrPlate)


                            CurrentRow = CurrRow
                            CurrentPlate = CurrPlate
                        End If
                        If Panel_DefectList.Visible = True Then
                            ShowList(True)
                        Else
                            ShowList(False)
                        End If
                        Try
                            DrawThumbnail()
                        Catch ex As Exception
                        End Try
                    End If
                    Me.Cursor = Cursors.Default
                Catch ex As Exception
                End Try
            Case "Statistics"
                Try
                    StatusBar1.Panels(0).Text = "Gathering Statistical information"

                    ' Each checked radio button triggers its own statistics pass into PictureBox8.
                    If RadioButton7.Checked = True Then
                        Dim Statistic As New Statistics
                        StatusBar1.Panels(0).Text = "Gathering Tank Statistics"
                        Statistic.ShowTank(PictureBox8)
                    End If
                    If RadioButton8.Checked = True Then
                        StatusBar1.Panels(0).Text = "Gathering Plate Statistics"
                        Dim Statistic As New Statistics
                        Statistic.STATSFillRowCombo()
                        Dim tempRow As Int32
                        Dim tempPlate As Int32
                        Try
                            ' The combo positions are used as zero-based row and plate indices. If
                            ' reading them throws, both fall back to 0.
                            tempRow = ComboBox1.SelectedIndex
                            tempPlate = ComboBox2.SelectedIndex

                        Catch ex As Exception
                            tempRow = 0
                            tempPlate = 0
                        End Try
                        Dim templist As Boolean = CheckBox9.Checked
                        Statistic.ShowPlate(PictureBox8, tempRow, tempPlate)
                    End If
                    If RadioButton32.Checked = True Then
                        Try
                            ' The array length is used as a Boolean, so zero annulars skip this
                            ' block. If the array itself is missing, the outer Catch absorbs the
                            ' error.
                            If Annular_tracks.Annular.Length Then
                                StatusBar1.Panels(0).Text = "Gathering Annular Statistics"
                                Dim Statistic As New Statistics
                                Statistic.STATSFillAnnularCombo()
                                ' Non-numeric combo text throws here, outside the inner Try. The
                                ' outer Catch, not the ApplicationException handler, absorbs that
                                ' error.
                                Dim Annularnum As Int32 = Convert.ToInt32(ComboBox12.Text)
                                Try
                                    Statistic.ShowAnnular(PictureBox8, Annularnum)

                                Catch ex As ApplicationException

                                End Try
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                    ' Expands the statistics group box by simulating its toggle button's click
                    ' when it is collapsed.
                    If GB24Expanded = False Then Button27.PerformClick()
                    Me.Cursor = Cursors.Default
                Catch ex As Exception
                End Try
            Case "Edit Data"
                Try
                    ' Without FULL_VERSION the tab only shows a status message and the read-only
                    ' painting.
                    If FULL_VERSION = True Then
                        Panel44.Visible = False
                        ' A scale of zero means it was never set, so both track bars start at 6
                        ' and the scale becomes 6 / 10 = 0.6.
                        If EditPlateScale = 0 Then
                            TrackBar20.Value = 6
                            EditPlateScale = TrackBar20.Value / 10
                            TrackBar22.Value = 6
                        End If
                        If CommonAtt.DrawAnnularPlate = True Then
                            ' In annular mode both the edit scale and AnnularScale follow
                            ' TrackBar22, where 6 gives 0.6.
                            EditPlateScale = TrackBar22.Value / 10
                            AnnularScale = TrackBar22.Value / 10
                            RadioButton20.Checked = True
                            Try
                                Dim Data As New EditData
                                Data.FillPlateData()
                                Data.FillAnnularComboEditData(False)
                                Using annularGraphics As Graphics = PictureBox10.CreateGraphics
                                    DrawAnnular(annularGraphics, PictureBox10, True)
                                End Using
                            Catch ex As Exception

                            End Try
                            Try
                                ' StartCorner 2 shows "Bottom - Left" and 3 shows "Bottom -
                                ' Right". Other values leave the combo text unchanged, and an
                                ' index past the array end shows "Bottom - Left".
                                If AnnularIndex < Annular_tracks.Annular.Length Then
                                    Select Case Annular_tracks.Annular(AnnularIndex).StartCorner
                                        Case 2
                                            ComboBox5.Text = "Bottom - Left"
                                        Case 3
                                            ComboBox5.Text = "Bottom - Right"
                                    End Select

                                Else
                                    ComboBox5.Text = "Bottom - Left"
                                End If
                            Catch ex As Exception

                            End Try
                        Else
                            RadioButton19.Checked = True
                            StatusBar1.Panels(0).Text = "Gathering Tank information"
                            Dim draw As New DrawPlate
                            draw.DrawEditPlate(EditRow, EditPlate, PictureBox10, EditPlateScale, False)
                        End If


                        ' The layout draw reads the shared scroll offsets. The offsets and
                        ' CommonAtt.Scale are saved, the layout's own scroll bar values are
                        ' swapped in, and everything is restored after drawing so other views keep
                        ' their position.
                        If TankLayoutButton = True Then
                            Dim tempZoom As Double, X, Y As Double
                            tempZoom = Common.CommonAtt.Scale
                            X = ScrollOffsetX
                            Y = ScrollOffsetY
                            ScrollOffsetX = LayoutHScrollBarValue
                            ScrollOffsetY = LayoutVScrollBarValue
                            Dim Data As New PlateLayout
                            Data.DrawLayout(LayoutPic, False)
                            ScrollOffsetX = X
                            ScrollOffsetY = Y
                            Common.CommonAtt.Scale = tempZoom
                        End If
                    Else

                        StatusBar1.Panels(0).Text = "Edit Data facility only available in read only version"

                        paint_Read_Only()
                    End If
                    Me.Cursor = Cursors.Default
                    ' When not in row/plate text mode, the panel shows the sequence number of the
                    ' edited plate. EditRow and EditPlate are zero-based, hence the + 1 for
                    ' RowPlateToNumber.
                    If RowPlateText = True Then
                        Panel55.Visible = False
                    Else
                        Panel55.Visible = True
                        ComboBox15.Text = CStr(RowPlateNumberingClass.RowPlateToNumber(EditRow + 1, EditPlate + 1))

                    End If
                Catch ex As Exception
                End Try
            Case "Tank Comparison"
                Me.Cursor = Cursors.Default
                RedrawComparisonTank()
            Case "Plate Comparison"
                Try
                    DrawCompare = True
                    Me.Cursor = Cursors.Default
                    ' Each collapsed comparison group box is expanded by simulating its button's
                    ' click.
                    If GB14Expanded = False Then
                        Button14.PerformClick()
                    End If
                    If GB15Expanded = False Then
                        Button15.PerformClick()
                    End If
                    If GB16Expanded = False Then
                        Button16.PerformClick()
                    End If
                    Me.Cursor = Cursors.Default
                Catch ex As Exception
                End Try

            Case "Tank Customisation"
                Try
                    Me.Cursor = Cursors.Default
                    PictureBox17.Cursor = Cursors.Default
                    ' Picture references are switched off only for this redraw, then the user's
                    ' setting is put back.
                    Dim temp_Picture_ref_check As Boolean = Show_Picture_references
                    Show_Picture_references = False
                    ReDrawShapePicture()
                    Show_Picture_references = temp_Picture_ref_check
                    Me.Cursor = Cursors.Default
                Catch ex As Exception
                End Try
            Case "Weld Inspection"
                Try
                    StatusBar1.Panels(0).Text = "Gathering Vacuum box information"
                    ' Saves the offsets and zoom, then draws from the origin at ZoomAppru. The
                    ' restore at the end of the branch also runs if the vacuum drawing throws,
                    ' because the inner Catch swallows the error.
                    Dim tempX, tempY As Int32
                    Dim temp As Double
                    tempX = ScrollOffsetX
                    tempY = ScrollOffsetY
                    temp = ZoomFactor
                    ScrollOffsetX = 0
                    ScrollOffsetY = 0
                    ZoomFactor = ZoomAppru

                    ' When ShowVacPlate is False the whole tank's vacuum box data is drawn.
                    ' Otherwise only the plate at CurrentVacRow and CurrectVacPlate is drawn and
                    ' named in the status bar.
                    If ShowVacPlate = False Then


                        Try
                            ZoomFactor = ZoomAppru
                            Me.Cursor = Cursors.WaitCursor
                            Dim WeldInspect As New Vacuum(Me, PictureBox11, StatusBar1, VacInfoLabel, VacMenu)
                            StatusBar1.Panels(0).Text = "Rendering Vacuum box data"
                            WeldInspect.DrawVac(PictureBox11, PictureBox1)
                            PictureBox11.Image = VACBMP
                            Me.Cursor = Cursors.Default
                            ZoomFactor = temp
                            Me.Cursor = Cursors.Default

                        Catch ex As Exception
                        End Try
                    Else
                        StatusBar1.Panels(0).Text = "Rendering Vacuum box data"
                        Dim draw As New DrawPlate
                        draw.DrawVACPlate(CurrentVacRow, CurrectVacPlate, PictureBox11, 7)
                        PictureBox11.Image = BarePlate
                        Me.Cursor = Cursors.Default
                        SetRowPlateTextStatusBar(CurrentVacRow, CurrectVacPlate)
                        StatusBar1.Update()

                    End If
                    Me.Cursor = Cursors.Default
                    ScrollOffsetX = tempX
                    ScrollOffsetY = tempY
                    ZoomFactor = temp

                Catch ex As Exception
                End Try
        End Select
        ' Resets the cursor whatever branch ran, including tabs that match no Case.
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Draws the tank customisation picture at the ZoomAppru zoom from the origin. The offsets,
    ''' zoom and CommonAtt.Scale are saved first and restored last. That restore runs only when the
    ''' fill and draw calls complete without an exception.
    ''' </summary>
    Public Sub ReDrawShapePicture()
        Dim tempX, tempY As Int32
        Dim temp, tempscale As Double
        tempX = CInt(ScrollOffsetX)
        tempY = CInt(ScrollOffsetY)
        temp = ZoomFactor
        tempscale = Common.CommonAtt.Scale
        ScrollOffsetX = 0
        ScrollOffsetY = 0
        ZoomFactor = ZoomAppru
        FGD_TankCustomisation.FillControl(PictureBox17, False, False, False)
        Dim temp_graph As Graphics
        temp_graph = PictureBox17.CreateGraphics()
        ' The control's surface is cleared to white after FillControl and before DGD draws onto
        ' it. The Graphics object is disposed once drawing is done.
        temp_graph.Clear(Color.White)
        DGD.DrawControlApp(temp_graph, PictureBox17, True, False, False)

        temp_graph.Dispose()
        ScrollOffsetX = tempX
        ScrollOffsetY = tempY
        ZoomFactor = temp
        Common.CommonAtt.Scale = tempscale
    End Sub

    Private Sub GroupBox23_Enter(sender As Object, e As EventArgs) Handles GroupBox23.Enter

    End Sub

    Private Sub DomainUpDown1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
           Handles DomainUpDown1.KeyUp
        ' Only Enter applies the typed angle. Text that does not convert to an Int32, or an error
        ' inside AngleChanged, resets ShapeTemp's angle, the box text and the drawing to 0.
        If e.KeyCode = Keys.Enter Then
            Try
                AngleChanged(Convert.ToInt32(DomainUpDown1.Text))
            Catch ex As Exception
                ShapeTemp.Angle = 0
                DomainUpDown1.Text = 0
                AngleChanged(0)
            End Try


        End If
    End Sub

    Private Sub TrackBar11_ValueChanged(sender As Object, e As EventArgs) Handles TrackBar11.ValueChanged

    End Sub

    Private Sub TrackBar10_ValueChanged(sender As Object, e As EventArgs) Handles TrackBar10.ValueChanged

    End Sub

    Private Sub TrackBar11_SizeChanged(sender As Object, e As EventArgs) Handles TrackBar11.SizeChanged

    End Sub

    Private Sub PictureBox17_Click(sender As Object, e As EventArgs) Handles PictureBox17.Click
        ' Gives the picture box focus when it is clicked.
        PictureBox17.Focus()
    End Sub

    ''' <summary>
    ''' Takes over arrow keys only on the Edit Data tab while the layout is shown in custom plate
    ''' text mode; every other case goes to the base handler. Left and Up step the sequence counter
    ''' down, with a floor of 0. Right and Down step it up, with a ceiling of TotalNumberOfPlates.
    ''' For example, with 40 plates a count of 40 steps to 41 and is clamped back to 40.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        If TabControl1.SelectedTab.Text = "Edit Data" And TankLayoutButton = True And CustomisePlateText = True Then
            LayoutPic.Focus()

            Select Case e.KeyCode
                Case Keys.Left
                    CustomisePlate_Curent_Count -= 1

                    If CustomisePlate_Curent_Count < 0 Then
                        CustomisePlate_Curent_Count = 0
                    End If
                Case Keys.Up
                    CustomisePlate_Curent_Count -= 1

                    If CustomisePlate_Curent_Count < 0 Then
                        CustomisePlate_Curent_Count = 0
                    End If
                Case Keys.Right
                    NumberofPlatesTemp = TotalNumberOfPlates()
                    CustomisePlate_Curent_Count += 1
                    If CustomisePlate_Curent_Count >= NumberofPlatesTemp Then
                        CustomisePlate_Curent_Count = NumberofPlatesTemp
                    End If
                Case Keys.Down
                    NumberofPlatesTemp = TotalNumberOfPlates()
                    CustomisePlate_Curent_Count += 1
                    If CustomisePlate_Curent_Count >= NumberofPlatesTemp Then
                        CustomisePlate_Curent_Count = NumberofPlatesTemp
                    End If
            End Select
            ' Any key in this mode, not just arrows, converts the counter to zero-based row and
            ' plate, shows them 1-based in the status bar, and redraws the layout.
            Dim tempRow, tempPlate As Int32
            Forms.FormParent.PlateToNumberToRowPlate(CustomisePlate_Curent_Count, tempRow, tempPlate)
            Forms.FormParent.StatusBar1.Panels(1).Text = ""
            Forms.FormParent.SetRowPlateTextStatusBar(tempRow + 1, tempPlate + 1)
            Dim Data As New PlateLayout
            ' The layout is drawn with its own scroll bar offsets, and PrevAllTankX and
            ' PrevAllTankY are zeroed before the draw.
            ScrollOffsetX = LayoutHScrollBarValue
            ScrollOffsetY = LayoutVScrollBarValue
            PrevAllTankX = 0
            PrevAllTankY = 0
            Data.DrawLayout(LayoutPic, False)
        Else
            MyBase.OnKeyDown(e)
        End If
    End Sub

    ''' <summary>
    ''' In custom text mode with the flag clear, Enter sets OutputNotUsed before opening the dialog,
    ''' so the condition fails and the dialog cannot open again from this handler. MyBase.OnKeyUp is
    ''' not called in either branch, so this override does not raise the form's KeyUp event.
    ''' </summary>
    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)

        If TabControl1.SelectedTab.Text = "Edit Data" And TankLayoutButton = True And CustomisePlateText = True And CustomPlateEntry.OutputNotUsed = False Then
            LayoutPic.Focus()

            Dim tempkey As Keys = e.KeyCode
            Select Case tempkey
                Case Keys.Enter
                    If CustomPlateEntry.OutputNotUsed = False Then
                        CustomPlateEntry.OutputNotUsed = True
                        ChangeCustomTextDialog(CustomisePlate_Curent_Count)
                        e.SuppressKeyPress = True
                    End If

            End Select
            ' Every key released in this mode is marked as suppressed, not just Enter.
            e.SuppressKeyPress = True
        Else
            ' Any key released outside the mode, or while the flag is set, clears OutputNotUsed.
            ' After the dialog closes, the next key-up re-arms Enter instead of reopening the
            ' dialog.
            CustomPlateEntry.OutputNotUsed = False
            Select Case e.KeyCode
                Case Keys.Escape
                    bRunning = False
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Converts the sequence number to zero-based row and plate and shows that plate's current
    ''' custom text in the dialog. The text is written back only on OK. The layout is redrawn
    ''' whether or not the dialog was accepted.
    ''' </summary>
    Private Sub ChangeCustomTextDialog(Plate As Int32)
        Dim tempRow, tempPlate As Int32
        Forms.FormParent.PlateToNumberToRowPlate(Plate, tempRow, tempPlate)
        CustomPlateEntry.Label1.Text = "Enter custom Plate ID for Row: " & CStr(tempRow + 1) & ", Plate: " & CStr(tempPlate + 1)
        CustomPlateEntry.Current_CustomText = TankData.Tank.Row(tempRow).Plates(tempPlate).CustomNumbering
        If CustomPlateEntry.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TankData.Tank.Row(tempRow).Plates(tempPlate).CustomNumbering = CustomPlateEntry.Output
        End If

        Dim Data As New PlateLayout
        ScrollOffsetX = LayoutHScrollBarValue
        ScrollOffsetY = LayoutVScrollBarValue
        PrevAllTankX = 0
        PrevAllTankY = 0
        Data.DrawLayout(LayoutPic, False)
    End Sub

    ''' <summary>
    ''' Takes zero-based indices, and any negative index returns before the dialog opens. It also
    ''' moves CustomisePlate_Curent_Count to this plate so arrow key stepping continues from it. For
    ''' example, RowIndex 0 and PlateIndex 2 use RowPlateToNumber(1, 3).
    ''' </summary>
    Private Sub ChangeCustomTextDialog(RowIndex As Int32, PlateIndex As Int32)
        If (RowIndex < 0 Or PlateIndex < 0) = True Then Exit Sub
        CustomisePlate_Curent_Count = RowPlateNumberingClass.RowPlateToNumber(RowIndex + 1, PlateIndex + 1)

        CustomPlateEntry.Label1.Text = "Enter custom Plate ID for Row: " & CStr(RowIndex + 1) & ", Plate: " & CStr(PlateIndex + 1)
        CustomPlateEntry.Current_CustomText = TankData.Tank.Row(RowIndex).Plates(PlateIndex).CustomNumbering
        If CustomPlateEntry.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TankData.Tank.Row(RowIndex).Plates(PlateIndex).CustomNumbering = CustomPlateEntry.Output
        End If

        Dim Data As New PlateLayout
        ScrollOffsetX = LayoutHScrollBarValue
        ScrollOffsetY = LayoutVScrollBarValue
        PrevAllTankX = 0
        PrevAllTankY = 0
        Data.DrawLayout(LayoutPic, False)
    End Sub

End Class
