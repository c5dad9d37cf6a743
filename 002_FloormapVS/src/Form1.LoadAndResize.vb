' Handles start-up, exit, tank-file loading, window layout and the animated menu groups of the
' main form. A load runs from LoadTank into LoadProcess, which asks whether to save the current
' tank, disables the form and calls LoadThread to read the file and fill the annular controls.
' When DrawWithLoad is set, LoadProcess then draws the tank and fills the edit data. LoadThread
' and the progress window in ShowProgressThread share ThreadExecuting, ProgVal, UpperLabel and
' LowerLabel: the window polls them until LoadThread clears ThreadExecuting. The Scroll functions
' pass the expand and collapse animations to the form's thread; ScrollInProgress guards them, and
' GroupBoxID and TempGB tell the animation which group to move.
Option Strict Off
Imports MilaBex.Data_Transfer
Imports System.Math
Imports System.String
Imports System.IO
Imports System.Threading
Imports System.Messaging
Imports MilaBex.GradientFill

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True when a load also draws the tank and fills the edit data (LoadTank, the start wizard); the tank
    ''' comparison loads its second tank with it False.
    ''' </summary>
    Public Shared DrawWithLoad As Boolean
    Dim LoadCanceled As Boolean
    Dim ResizeForm As Boolean
    ''' <summary>
    ''' Default zoom of the tank and plate trackbars (tenths of the zoom factor), the value they
    ''' start with.
    ''' </summary>
    Const PlateZoomDefault As Integer = 8


    ''' <summary>
    ''' Starts each run with an empty temporary directory by removing and recreating it. It then
    ''' hides whichever of the register or unregister menu items does not match the licence state in
    ''' FULL_VERSION.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Cursor = Cursors.Arrow
        Dim n As New Real_Representation_tool
        n.Temp_dir_remove()
        n.Temp_dir_create()
        Me.Visible = True

        If FULL_VERSION = False Then
            UnregisterThisSoftwareToolStripMenuItem.Visible = False
        Else
            ActivateThisSoftwareToolStripMenuItem.Visible = False
        End If


    End Sub


    ''' <summary>
    ''' Ends the process, and a demo build ends at once without asking to save. Otherwise, when a
    ''' tank is loaded, Cancel returns to the program, Yes saves the tank first and No exits without
    ''' saving. The temporary directory is removed on the way out, and any error doing so is ignored
    ''' so the exit still happens.
    ''' </summary>
    Public Sub ExitSoftware()

        If DEMO Then
            End
        End If

        Dim result As Double
        If Common.CommonAtt.LoadFlag Then
            result = MsgBox("Do you wish to save the file", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNoCancel, "Save Settings")
            If result = vbCancel Then
                Exit Sub
            ElseIf result = vbYes Then
                Dim n As New Save
                n.saveTNK()
            ElseIf result = vbNo Then

            End If
        End If
        enableForm(False)

        bRunning = False
        Dim n1 As New Real_Representation_tool()
        Try
            n1.Temp_dir_remove()
        Catch ex As Exception

        End Try

        End


    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click, MenuItem2.Click
        ExitSoftware()
    End Sub

    Private Sub SetupProgressLogo(p As Progress, t As System.Windows.Forms.Timer)

    End Sub


    Private Sub MenuItem4_Click(sender As Object, e As EventArgs) Handles MenuItem4.Click, LoadTankToolStripMenuItem.Click

        LoadTank()

    End Sub
    ''' <summary>
    ''' Loads a tank file with drawing and edit-data filling turned on, then closes any tank
    ''' comparison and clears tank customisation. If the load throws, ThreadExecuting is cleared so
    ''' a progress window waiting on it can close, the form is re-enabled, and the message is shown.
    ''' </summary>
    Public Sub LoadTank()

        DrawWithLoad = True
        Try

            LoadProcess(True)

            CloseTankCompare()
            ClearTankCusotmisation()
            enableForm(False)
        Catch ex As Exception
            ThreadExecuting = False
            enableForm(False)
            Me.Enabled = True
            MsgBox(ex.Message)
        End Try
        Exit Sub


    End Sub

    ''' <summary>
    ''' Asks whether to save the loaded tank before another one is read, and returns False only for
    ''' Cancel, which stops the load. No returns True at once. Yes sets the result to True, then
    ''' clicks MenuItem8 before returning True. With no tank loaded nothing is asked and the result
    ''' is True.
    ''' </summary>
    Private Function CheckLoaded() As Boolean
        Dim result As Double
        If Common.CommonAtt.LoadFlag Then
            result = MsgBox("Do wish to save the current Tank file", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNoCancel, "Save Settings")
            If result = vbCancel Then
                Return False
            ElseIf result = vbYes Then
                CheckLoaded = True
            ElseIf result = vbNo Then
                Return True
            End If
            MenuItem8.PerformClick()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Shows a progress window owned by the form and keeps it in step with the shared load state.
    ''' It stays hidden until ShowProgress turns True, checking every millisecond. While
    ''' ThreadExecuting is True it copies ProgVal and the two label strings into the window on each
    ''' pass. LoadThread clears ThreadExecuting when it finishes, which ends the loop and closes and
    ''' disposes the window.
    ''' </summary>
    Private Sub ShowProgressThread()
        Dim n As New Progress
        n.Owner = Me
        n.Show()
        n.BringToFront()
        n.Visible = False
        Dim t As New System.Windows.Forms.Timer
        t.Start()
        While ShowProgress = False
            Thread.Sleep(1)
        End While
        n.Visible = True

        n.Update()
        Application.DoEvents()
        Application.DoEvents()
        Application.DoEvents()
        Application.DoEvents()


        While ThreadExecuting
            n.Visible = True
            MessageQueue.ClearConnectionCache()
            ' LoadThread moves ProgVal through 40, 60, 80 and 100 during a successful read.
            n.ProgressBar1.Value = ProgVal
            n.Label1.Text = UpperLabel
            n.Label2.Text = LowerLabel
            n.Update()
            Dim result As Integer = GetQueueStatus(MessageFlag)
            If result = 0 Then
                Application.DoEvents()
            End If

        End While

        t.Stop()
        n.Close()
        n.Dispose()

    End Sub


    ''' <summary>
    ''' Leaves comment entry before a load. It clears the comment text, disables its group and
    ''' Button48, and clicks Button47 when that button is enabled so its click handler runs.
    ''' </summary>
    Public Sub DisableAddComments()
        TextBox30.Text = ""
        GroupBox26.Enabled = False
        Button48.Enabled = False
        If Button47.Enabled Then
            Button47.PerformClick()
        End If


    End Sub

    ''' <summary>
    ''' Runs one tank load on the calling thread. It returns True on success and False when the user
    ''' cancels the save prompt or the file read is cancelled. When LoadComp is set the save prompt
    ''' is skipped. With ReturnToTankView the first tab is selected after the read. If DrawWithLoad
    ''' is also set, the tank, compass, thumbnail and edit data are then drawn or filled. Several
    ''' drawing steps catch their own errors so the load still completes.
    ''' </summary>
    Public Function LoadProcess(ReturnToTankView As Boolean) As Boolean
        cancelled = False
        Application.DoEvents()
        LoadCanceled = False
        Dim LoadOk As Boolean
        If LoadComp = False Then
            LoadOk = CheckLoaded()
        Else
            LoadOk = True
        End If

        If LoadOk Then
            ' The form stays disabled and ThreadExecuting stays True for the whole read, and
            ' LoadThread clears the flag when it is done.
            Me.Enabled = False
            ThreadExecuting = True
            ' With ReturnToTankView but no LoadComp, nothing here changes the view before the
            ' read. Without ReturnToTankView, comment entry is closed and the form disabled.
            If ReturnToTankView Then
                If LoadComp Then
                    TabControl1.SelectTab("Tank_View")
                    DisableAddComments()
                    ShowBackground()
                    Application.DoEvents()
                    disableForm()
                End If
            Else
                DisableAddComments()
                disableForm()
            End If

            ' Called directly, so the file read and control filling finish on this thread before
            ' the next line runs. It sets cancelled when the loader reports failure.
            LoadThread()

            ' This early return skips the final enableForm, the ChangeAnnular redraw and the
            ' garbage collection below.
            If cancelled Then
                Me.Enabled = True
                Return False
            End If
            ' Applied after the read so the loaded tank's numbering flags follow the radio buttons
            ' currently on the form.
            ReInitialiseTankNumbering()
            If ReturnToTankView Then

                TabControl1.SelectedIndex = 0
                TabControl1.Select()
                PictureBox1.Update()


                If DrawWithLoad Then
                    Common.CommonAtt.LoadFlag = True
                    ' The compass, its label and its slider show the loaded tank's north.
                    Common.CommonAtt.NorthAngle = TankData.North.Angle
                    TrackBar19.Value = Common.CommonAtt.NorthAngle

                    Try
                        Dim FillG As New FillGraphicData
                        FillG.FillControl(PictureBox1, True, False, False)
                        ' Both surfaces are selected so the first drawing after a load shows the
                        ' whole tank.
                        Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Both
                        DrawTankSelectedSide(Common.CommonAtt.CurrentSurface_3D)
                        DisplaySelectedSurface()
                    Catch ex As Exception
                        MsgBox(ex.ToString)
                    End Try

                    SetNorthIndicatorText()
                    Try
                        DrawThumbnail()
                    Catch ex As Exception

                    End Try
                End If

                ' Restored from the shared offsets. A value outside a trackbar's range throws,
                ' which is ignored here and leaves that trackbar unchanged.
                Try
                    TrackBar13.Value = Common.CommonAtt.AnnYOffsetTrackBarVal
                    TrackBar14.Value = Common.CommonAtt.AnnXOffsetTrackBarVal
                Catch ex As Exception

                End Try

                FillAnnularComboBoxPlateView(True)
                ' Overrides the DrawAnnularPlate value LoadThread took from RadioButton21, so
                ' after a load Form1_Resize draws the scales with DrawPlate.
                Common.CommonAtt.DrawAnnularPlate = False

                Try
                    If DrawWithLoad Then
                        setProfileText()
                        Dim dg As New EditData
                        dg.FillRowComboEditData()
                        dg.FillTankData()
                    End If
                Catch ex As Exception

                End Try
            End If
            Me.Cursor = Cursors.Default
            ' Resets the flag the progress window waits on before it appears, ready for the next
            ' load.
            ShowProgress = False
            Me.Refresh()

            If cancelled Then
                cancelled = False
                MenuItem1.Enabled = True


            Else
                Common.CommonAtt.LoadFlag = True
                LoadProcess = True
            End If

            GC.WaitForPendingFinalizers()
            GC.Collect()
            HideLogo()
        Else
            LoadProcess = False
        End If

        ' Reached both after a successful read and after a cancelled save prompt. The form is
        ' re-enabled and, with ReturnToTankView, ChangeAnnular updates the annular view.
        enableForm(False)
        Cursor.Current = Cursors.Default
        Me.Refresh()
        Me.Update()
        Button3.Update()

        Me.Enabled = True
        If ReturnToTankView Then
            ChangeAnnular()
        End If
        GC.Collect()
        Exit Function

    End Function

    ''' <summary>
    ''' Copies the row and plate numbering choice from three radio buttons into the shared settings
    ''' and the tank data. RadioButton1 turns numbering on and leaves RowPlateRasterText as it was.
    ''' RadioButton2 turns numbering and raster text off. RadioButton33 turns raster text on with
    ''' numbering off. With none checked nothing changes, and any exception is ignored.
    ''' </summary>
    Public Sub ReInitialiseTankNumbering()
        Try


        If RadioButton1.Checked Then
            Common.CommonAtt.RowPlateText = True
            TankData.Tank.RowPlateNumbering = True


        ElseIf RadioButton2.Checked Then
            Common.CommonAtt.RowPlateText = False
            TankData.Tank.RowPlateRasterText = False
            TankData.Tank.RowPlateNumbering = False
        ElseIf RadioButton33.Checked Then
            Common.CommonAtt.RowPlateText = False
            TankData.Tank.RowPlateRasterText = True
            TankData.Tank.RowPlateNumbering = False
        End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads the tank file through Load.LoadTNKData. On success it resets the plate zoom and fills
    ''' the annular controls from TankData.Tank.Annular. On failure it sets cancelled and changes no
    ''' control. On both paths it ends by clearing ThreadExecuting, which releases the loop in
    ''' ShowProgressThread that displays ProgVal and LowerLabel.
    ''' </summary>
    Private Sub LoadThread()
        PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
        Dim loader As New Load

        If loader.LoadTNKData Then
            cancelled = False
            ' TrackBar1 holds tenths, so the default of 8 gives a ZoomFactor of 0.8.
            TrackBar1.Value = PlateZoomDefault
            Common.CommonAtt.ZoomFactor = PlateZoomDefault / 10
            LowerLabel = "Data Acquired and analysed successfully"
            ProgVal = 40
            Me.Cursor = Cursors.WaitCursor
            ProgVal = 60


            LowerLabel = "Rendering to screen"


            ProgVal = 80

            TextBox1.Text = TankData.Tank.Annular.NoOfPlates
            TextBox2.Text = Measure_Display(TankData.Tank.Annular.Width)
            TextBox3.Text = Measure_Display(TankData.Tank.Annular.InnerDiameter)
            ' An offset outside the range of TrackBar13 or TrackBar14 raises an exception here,
            ' which reaches the message box in LoadTank.
            TrackBar13.Value = Common.CommonAtt.AnnYOffsetTrackBarVal
            TextBox4.Text = TrackBar13.Value
            TrackBar14.Value = Common.CommonAtt.AnnXOffsetTrackBarVal
            TextBox5.Text = TrackBar14.Value

            ' The annular-plate draw flag mirrors the above or below choice read from the file.
            RadioButton21.Checked = TankData.Tank.Annular.IsPlateAbove
            Common.CommonAtt.DrawAnnularPlate = RadioButton21.Checked

            TrackBar6.Value = TankData.Tank.Annular.AngleOffset

            Me.Cursor = Cursors.Default

            LowerLabel = "Loading Complete"
            ProgVal = 100
            Common.CommonAtt.LoadFlag = True
        Else
            cancelled = True



        End If

        ThreadExecuting = False
    End Sub



    ''' <summary>
    ''' Lays out every tab's views against the tab control each time the form changes size. It then
    ''' redraws the scales and, with a tank loaded, the thumbnail, the customisation view and the
    ''' zoomed plate. Most views are stretched to 16 pixels inside the right and bottom of the tab
    ''' area, less the status bar height.
    ''' </summary>
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        If FULL_VERSION = False Then
            paint_Read_Only()

        End If

        ActivationPanel.Width = Me.Width
        ActivationPanel.Height = Me.Height

        ' DataGrid2 is sized from VerScaleBox and PictureBox3 before they are resized further
        ' down, so it takes their sizes from the previous layout pass.
        DataGrid2.Width = VerScaleBox.Width + PictureBox3.Width
        DataGrid2.Height = HorScaleBox.Height + PictureBox3.Height

        ResizeForm = True

        TabControl1.Width = Me.Width
        TabControl1.Height = StatusBar1.Top - TabControl1.Location.Y + 10


        ' NewRectangle is the tab control's bounds made 10 pixels taller, and the layout below
        ' measures from its Right and Bottom. For example, a 1000 by 600 tab control at (0, 24)
        ' gives Right 1000 and Bottom 634. A PictureBox1 at (8, 30) with a 22-pixel status bar
        ' then becomes 976 wide and 634 - 16 - 30 - 22 = 566 high.
        Dim NewRectangle As Rectangle = New Rectangle()
        NewRectangle.X = TabControl1.Location.X
        NewRectangle.Y = TabControl1.Location.Y
        NewRectangle.Width = TabControl1.Width
        NewRectangle.Height = TabControl1.Height + 10


        PictureBox1.Width = NewRectangle.Right - 16 - PictureBox1.Location.X
        PictureBox1.Height = NewRectangle.Bottom - 16 - PictureBox1.Location.Y - StatusBar1.Height

        ' Button28 is pinned 6 pixels inside the right edge and runs almost the height of
        ' PictureBox1.
        Button28.Left = NewRectangle.Right - Button28.Width - 6
        Button28.Top = Tank_View.Top
        Button28.Height = PictureBox1.Height - 5
        PictureBox8.Height = NewRectangle.Bottom - 16 - PictureBox8.Location.Y - StatusBar1.Height


        Panel1.Height = NewRectangle.Bottom - 8 - Panel1.Location.Y - StatusBar1.Height

        Panel2.Height = Panel1.Height

        ' The horizontal scale runs along the top, leaving room on the right for the vertical
        ' scale and Button28. The vertical scale starts below its right end, Panel21 fills the
        ' corner square the two share, and PictureBox3 fills the area under the horizontal scale.
        HorScaleBox.Top = 0
        HorScaleBox.Width = NewRectangle.Right - 16 - PictureBox3.Location.X - VerScaleBox.Width - Button28.Width

        VerScaleBox.Top = HorScaleBox.Bottom
        VerScaleBox.Left = HorScaleBox.Right
        VerScaleBox.Height = NewRectangle.Bottom - 16 - StatusBar1.Height - HorScaleBox.Height

        Panel21.Top = HorScaleBox.Top
        Panel21.Left = VerScaleBox.Left
        Panel21.Height = HorScaleBox.Height
        Panel21.Width = VerScaleBox.Width

        PictureBox3.Top = HorScaleBox.Bottom
        PictureBox3.Width = HorScaleBox.Width
        PictureBox3.Height = VerScaleBox.Height

        ' With CheckBox9 checked, DataGrid1 is shown and PictureBox8 starts at its right edge.
        ' Otherwise the grid is hidden and PictureBox8 runs across the full width from the left
        ' edge.
        If CheckBox9.Checked Then
            PictureBox8.Left = DataGrid1.Right
            PictureBox8.Width = NewRectangle.Right - 16 - DataGrid1.Right
            PictureBox8.Height = NewRectangle.Bottom - 16 - PictureBox8.Location.Y - StatusBar1.Height
            DataGrid1.Visible = True
            DataGrid1.Height = PictureBox8.Height - 8
        Else
            PictureBox8.Left = 0
            PictureBox8.Width = NewRectangle.Right - 16 - PictureBox8.Location.X
            PictureBox8.Height = NewRectangle.Bottom - 16 - PictureBox8.Location.Y - StatusBar1.Height
            DataGrid1.Visible = False
        End If


        PictureBox9.Height = PictureBox1.Height - 2
        ' Panel8 sits directly left of Button28 at the same height, and LegendResize then spaces
        ' the legend inside it.
        Panel8.Top = Button28.Top
        Panel8.Left = Button28.Left - Panel8.Width
        Panel8.Height = Button28.Height
        LegendResize()


        Panel3.Height = Panel1.Height
        Panel43.Height = Panel3.Height


        PictureBox10.Width = NewRectangle.Right - 16 - PictureBox10.Location.X
        PictureBox10.Height = NewRectangle.Bottom - 16 - PictureBox10.Location.Y - StatusBar1.Height
        LayoutPic.Width = PictureBox10.Width
        LayoutPic.Height = PictureBox10.Height

        PictureBox11.Width = NewRectangle.Right - 16 - PictureBox11.Location.X
        PictureBox11.Height = NewRectangle.Bottom - 16 - PictureBox11.Location.Y - StatusBar1.Height


        PictureBox14.Width = NewRectangle.Right - 16 - PictureBox14.Location.X
        PictureBox14.Height = NewRectangle.Bottom - 16 - PictureBox14.Location.Y - StatusBar1.Height

        Panel4.Height = Panel2.Height
        Panel5.Height = Panel2.Height
        Panel6.Height = Panel2.Height


        ' PictureBox15 and PictureBox16 share the height in two equal halves with an 8-pixel gap.
        ' For example, 600 pixels of room gives (600 - 16) / 2 = 292 each, with the lower box
        ' starting 8 pixels below the upper one.
        PictureBox15.Height = (NewRectangle.Bottom - 16 - PictureBox15.Location.Y - StatusBar1.Height - 16) / 2
        PictureBox15.Width = NewRectangle.Right - 32 - PictureBox15.Location.X
        PictureBox16.Top = PictureBox15.Bottom + 8
        PictureBox16.Height = PictureBox15.Height
        PictureBox16.Width = PictureBox15.Width

        PictureBox17.Width = NewRectangle.Right - 16 - PictureBox17.Location.X
        PictureBox17.Height = NewRectangle.Bottom - 16 - PictureBox17.Location.Y - StatusBar1.Height


        Statbuttonmove()

        Try
            ' DrawAnnulars draws the scales when the annular plate is shown and DrawPlate
            ' otherwise. Drawing errors are ignored so a resize before any data is loaded still
            ' completes.
            If Common.CommonAtt.DrawAnnularPlate Then
                Dim bg As New DrawAnnulars
                bg.DrawHScale(HorScaleBox)
                bg.DrawVScale(VerScaleBox)
                HorScaleBox.Update()
                VerScaleBox.Update()
            Else
                Dim bg As New DrawPlate
                bg.DrawHScale(HorScaleBox)
                bg.DrawVScale(VerScaleBox)
                HorScaleBox.Update()
                VerScaleBox.Update()
            End If
        Catch ex As Exception

        End Try


        Try
            ' Redraws only with a tank loaded. If TrackBar1's value cannot be turned into a zoom,
            ' the zoom and the trackbar fall back to the default 0.8 before DrawZoomingMouseUp
            ' redraws.
            If Common.CommonAtt.LoadFlag Then
                enableForm(False)
                Application.DoEvents()
                DrawThumbnail()
                RefreshDraw_TankCustomisation()
                Try
                    Common.CommonAtt.ZoomFactor = TrackBar1.Value / 10
                Catch ex As Exception
                    Common.CommonAtt.ZoomFactor = PlateZoomDefault / 10
                    TrackBar1.Value = PlateZoomDefault
                End Try
                DrawZoomingMouseUp()
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Divides Panel8 into 16 equal slots and stacks the legend colour panels in them. Panel9 to
    ''' Panel16 fill slots 1 to 8 back to back, while Panel17, Panel18 and Panel23 take slots 10, 12
    ''' and 14 with an empty slot between each. The first eight labels sit 8 pixels above their
    ''' panels' tops to mark the boundaries, Label53 marks the bottom of Panel16, and the last three
    ''' labels are centred on their panels.
    ''' </summary>
    Private Sub LegendResize()
        Dim n As Int16
        ' The / operator gives a Double that is rounded into the Int16. A Panel8 height of 500
        ' gives 31.25, so each slot is 31 pixels and Panel23 starts at 434.
        n = Panel8.Height / 16
        Panel9.Height = n
        Panel10.Height = n
        Panel11.Height = n
        Panel12.Height = n
        Panel13.Height = n
        Panel14.Height = n
        Panel15.Height = n
        Panel16.Height = n
        Panel17.Height = n
        Panel18.Height = n
        Panel23.Height = n


        Panel9.Top = n * 1
        Panel10.Top = n * 2
        Panel11.Top = n * 3
        Panel12.Top = n * 4
        Panel13.Top = n * 5
        Panel14.Top = n * 6
        Panel15.Top = n * 7
        Panel16.Top = n * 8
        Panel17.Top = n * 10
        Panel18.Top = n * 12
        Panel23.Top = n * 14


        Label8.Top = Panel9.Top - 8
        Label9.Top = Panel10.Top - 8
        Label10.Top = Panel11.Top - 8
        Label11.Top = Panel12.Top - 8
        Label12.Top = Panel13.Top - 8
        Label13.Top = Panel14.Top - 8
        Label14.Top = Panel15.Top - 8
        Label15.Top = Panel16.Top - 8


        Label53.Top = Panel16.Bottom - 8
        Label16.Top = Panel17.Top + (n / 2) - 8
        Label17.Top = Panel18.Top + (n / 2) - 8
        Label45.Top = Panel23.Top + (n / 2) - 8

    End Sub

    ''' <summary>
    ''' Expands or collapses a menu group from a background thread, which hands the animation to the
    ''' form's thread (controls moved and repainted from two threads at once crash the program under
    ''' Mono). Returns True when the group is being expanded and False when it is being collapsed.
    ''' The animation reads GroupBoxID and TempGB, so both are set before it starts. Each animation
    ''' sets ScrollInProgress back to False when it finishes.
    ''' </summary>
    Private Function ScrollButton(button As Button, groupbox As GroupBox, ID As Int32, GBExpanded As Boolean) As Boolean

        Dim Trd As Thread
        Dim GB As New ThreadStart(AddressOf ExpandThread)


        ' While an animation is still running, the call changes nothing and returns False whatever
        ' the group's state.
        If ScrollInProgress = False Then

            ScrollInProgress = True
            groupbox.Visible = True
            GroupBoxID = ID ' sets the GB type
            TempGB = groupbox
            If GBExpanded = False Then ' expand
                groupbox.Visible = True
                ' The new thread only calls Invoke, which queues the animation on the form's
                ' thread and waits. The animation runs once the form's thread is free, after this
                ' function returns, so the colours set below are already in place.
                Trd = New Thread(Sub() Invoke(GB))
                Trd.Priority = ThreadPriority.Lowest
                Trd.Start()
                button.BackColor = Common.CommonAtt.Colour_SelectedButtonColour
                button.ForeColor = Common.CommonAtt.Colour_ForeColourLight
                groupbox.BackColor = Common.CommonAtt.Colour_GroupBoxBackColour
                groupbox.ForeColor = Common.CommonAtt.Colour_GroupBoxForeColour
                ScrollButton = True
                groupbox.Refresh()
                button.Refresh()

            Else            'compress
                GB = New ThreadStart(AddressOf CompressThread)
                Trd = New Thread(Sub() Invoke(GB))
                Trd.Priority = ThreadPriority.Highest
                Trd.Start()
                button.BackColor = Common.CommonAtt.Colour_ButtonColour
                button.ForeColor = Common.CommonAtt.Colour_ForeColourLight
                ScrollButton = False
                ' The group is hidden here, before the queued collapse animation runs.
                groupbox.Visible = False
                button.Refresh()
            End If
        End If
    End Function


    ''' <summary>
    ''' Same pattern as ScrollButton, driving ExpandThread2 and CompressThread2 with both worker
    ''' threads at highest priority.
    ''' </summary>
    Private Function ScrollButton2(button As Button, groupbox As GroupBox, ID As Int32, GBExpanded As Boolean) As Boolean

        Dim Trd As Thread
        Dim GB As New ThreadStart(AddressOf ExpandThread2)


        If ScrollInProgress = False Then
            ScrollInProgress = True
            groupbox.Visible = True
            GroupBoxID = ID ' sets the GB type
            TempGB = groupbox
            If GBExpanded = False Then ' expand
                groupbox.Visible = True
                Trd = New Thread(Sub() Invoke(GB))
                Trd.Priority = ThreadPriority.Highest
                Trd.Start()
                button.BackColor = Common.CommonAtt.Colour_SelectedButtonColour
                button.ForeColor = Common.CommonAtt.Colour_ForeColourLight
                groupbox.BackColor = Common.CommonAtt.Colour_GroupBoxBackColour
                groupbox.ForeColor = Common.CommonAtt.Colour_GroupBoxForeColour
                ScrollButton2 = True
                groupbox.Refresh()
                button.Refresh()

            Else            'compress
                GB = New ThreadStart(AddressOf CompressThread2)
                Trd = New Thread(Sub() Invoke(GB))
                Trd.Priority = ThreadPriority.Highest
                Trd.Start()
                button.BackColor = Common.CommonAtt.Colour_ButtonColour
                button.ForeColor = Common.CommonAtt.Colour_ForeColourLight
                ScrollButton2 = False
                groupbox.Visible = False
                button.Refresh()
            End If
        End If
    End Function

    ''' <summary>
    ''' Same pattern for ExpandThread3 and CompressThread3, but here the group is made visible only
    ''' when expanding.
    ''' </summary>
    Private Function ScrollButton3(button As Button, groupbox As GroupBox, ID As Int32, GBExpanded As Boolean) As Boolean

        Dim Trd As Thread
        Dim GB As New ThreadStart(AddressOf ExpandThread3)
        If ScrollInProgress = False Then
            ScrollInProgress = True

            GroupBoxID = ID ' sets the GB type
            TempGB = groupbox
            If GBExpanded = False Then ' expand
                groupbox.Visible = True
                Trd = New Thread(Sub() Invoke(GB))
                Trd.Priority = ThreadPriority.Highest
                Trd.Start()
                button.BackColor = Common.CommonAtt.Colour_SelectedButtonColour
                button.ForeColor = Common.CommonAtt.Colour_ForeColourLight
                groupbox.BackColor = Common.CommonAtt.Colour_GroupBoxBackColour
                groupbox.ForeColor = Common.CommonAtt.Colour_GroupBoxForeColour
                ScrollButton3 = True
                groupbox.Refresh()
                button.Refresh()

            Else            'compress
                GB = New ThreadStart(AddressOf CompressThread3)
                Trd = New Thread(Sub() Invoke(GB))
                Trd.Priority = ThreadPriority.Highest
                Trd.Start()
                button.BackColor = Common.CommonAtt.Colour_ButtonColour
                button.ForeColor = Common.CommonAtt.Colour_ForeColourLight
                ScrollButton3 = False
                groupbox.Visible = False
                button.Refresh()
            End If
        End If
    End Function

    ''' <summary>
    ''' Same pattern for the stats group, using ExpandThreadStats and CompressThreadStats and
    ''' leaving the button and group colours unchanged.
    ''' </summary>
    Private Function ScrollStats(button As Button, groupbox As GroupBox, ID As Int32, GBExpanded As Boolean) As Boolean
        Dim Trd As Thread
        Dim GB As New ThreadStart(AddressOf ExpandThreadStats)
        If ScrollInProgress = False Then
            ScrollInProgress = True
            GroupBoxID = ID ' sets the GB type
            TempGB = groupbox
            If GBExpanded = False Then ' expand
                groupbox.Visible = True
                Trd = New Thread(Sub() Invoke(GB))
                Trd.Priority = ThreadPriority.Highest
                Trd.Start()
                ScrollStats = True
                groupbox.Refresh()
                button.Refresh()

            Else            'compress
                GB = New ThreadStart(AddressOf CompressThreadStats)
                Trd = New Thread(Sub() Invoke(GB))
                Trd.Priority = ThreadPriority.Highest
                Trd.Start()
                ScrollStats = False
                groupbox.Visible = False
                button.Refresh()
            End If
        End If

    End Function

    ''' <summary>
    ''' Collapses the group box chosen by GroupBoxID, held in TempGB, in 15-pixel steps from its
    ''' full height. On every step it restacks the four button and group box pairs so the buttons
    ''' below follow it up. The full height is the lowest child's bottom plus ExtraScroll. An ID
    ''' outside 1 to 4 leaves it at 0, so the loop runs once at height 0. At the end the group is
    ''' marked collapsed and ScrollInProgress is cleared so the next click is accepted.
    ''' </summary>
    Private Sub CompressThread()
        Dim I As Integer
        Dim ScrollMove_ As Integer = -15
        Dim StopPoint As Integer
        Select Case GroupBoxID
            Case 1

                StopPoint = GetLowestControlPoint(GroupBox1) + ExtraScroll
            Case 2

                StopPoint = GetLowestControlPoint(GroupBox2) + ExtraScroll
            Case 3

                StopPoint = GetLowestControlPoint(GroupBox3) + ExtraScroll
            Case 4

                StopPoint = GetLowestControlPoint(GroupBox4) + ExtraScroll
        End Select

        ' The loop stops at the last step above 0, so the final height is the full height modulo
        ' 15. A full height of 137 steps through 137, 122 and so on down to 2 pixels.
        For I = StopPoint To 0 Step ScrollMove_

            TempGB.Height = I
            ' Each group box tucks 8 pixels up under its button. The next button goes 8 pixels
            ' below the group box, or 8 below the button while the box still ends within the
            ' button. With Button1.Bottom at 40, a 100-pixel GroupBox1 spans 32 to 132 and Button2
            ' moves to 140, while a 2-pixel box ends at 34 and Button2 moves to 48.
            GroupBox1.Top = Button1.Bottom - 8
            If GroupBox1.Bottom <= Button1.Bottom Then
                Button2.Top = Button1.Bottom + 8
            Else
                Button2.Top = GroupBox1.Bottom + 8

            End If
            GroupBox2.Top = Button2.Bottom - 8
            If GroupBox2.Bottom <= Button2.Bottom Then
                Button3.Top = Button2.Bottom + 8
            Else
                Button3.Top = GroupBox2.Bottom + 8

            End If
            GroupBox3.Top = Button3.Bottom - 8
            If GroupBox3.Bottom <= Button3.Bottom Then
                Button4.Top = Button3.Bottom + 8
            Else
                Button4.Top = GroupBox3.Bottom + 8

            End If
            GroupBox4.Top = Button4.Bottom - 8

            TempGB.Refresh()


        Next
        Select Case GroupBoxID
            Case 1
                GB1Expanded = False
            Case 2
                GB2Expanded = False
            Case 3
                GB3Expanded = False
            Case 4
                GB4Expanded = False

        End Select

        ScrollInProgress = False

    End Sub

    ''' <summary>
    ''' Returns the largest Bottom among the container's direct child controls, in the container's
    ''' coordinates. It returns 0 when there are no children or no bottom is above 0.
    ''' </summary>
    Private Function GetLowestControlPoint(ByRef GroupBoxContainer As Control) As Integer
        Dim NumControls As Integer = GroupBoxContainer.Controls.Count
        Dim MaxBottom As Integer = 0
        Dim TmpControl As Control
        For Each TmpControl In GroupBoxContainer.Controls
            If TmpControl.Bottom > MaxBottom Then MaxBottom = TmpControl.Bottom
        Next
        Return MaxBottom
    End Function
    ''' <summary>
    ''' Works like CompressThread in reverse. It first aligns all four group boxes under their
    ''' buttons, then grows TempGB from 0 in 15-pixel steps while restacking the pairs. It then
    ''' marks the group expanded and clears ScrollInProgress.
    ''' </summary>
    Private Sub ExpandThread()
        GroupBox1.Top = Button1.Bottom - 8
        GroupBox2.Top = Button2.Bottom - 8
        GroupBox3.Top = Button3.Bottom - 8
        GroupBox4.Top = Button4.Bottom - 8
        Dim I As Integer
        Dim ScrollMove_ As Integer = 15

        Dim StopPoint As Integer

        Select Case GroupBoxID
            Case 1

                StopPoint = GetLowestControlPoint(GroupBox1) + ExtraScroll
            Case 2

                StopPoint = GetLowestControlPoint(GroupBox2) + ExtraScroll
            Case 3

                StopPoint = GetLowestControlPoint(GroupBox3) + ExtraScroll
            Case 4

                StopPoint = GetLowestControlPoint(GroupBox4) + ExtraScroll
        End Select

        ' Heights stop at the last multiple of 15 not above the full height, so a full height of
        ' 137 ends at 135.
        For I = 0 To StopPoint Step ScrollMove_
            TempGB.Height = I
            GroupBox1.Top = Button1.Bottom - 8

            If GroupBox1.Bottom <= Button1.Bottom Then
                Button2.Top = Button1.Bottom + 8
            Else
                Button2.Top = GroupBox1.Bottom + 8

            End If
            GroupBox2.Top = Button2.Bottom - 8

            If GroupBox2.Bottom <= Button2.Bottom Then
                Button3.Top = Button2.Bottom + 8
            Else
                Button3.Top = GroupBox2.Bottom + 8

            End If
            GroupBox3.Top = Button3.Bottom - 8
            If GroupBox3.Bottom <= Button3.Bottom Then
                Button4.Top = Button3.Bottom + 8
            Else
                Button4.Top = GroupBox3.Bottom + 8
            End If
            GroupBox4.Top = Button4.Bottom - 8
            TempGB.Refresh()
        Next
        Select Case GroupBoxID
            Case 1
                GB1Expanded = True
            Case 2
                GB2Expanded = True
            Case 3
                GB3Expanded = True
            Case 4
                GB4Expanded = True

        End Select


        ScrollInProgress = False

    End Sub

End Class
