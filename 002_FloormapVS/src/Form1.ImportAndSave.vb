' Runs tank-file imports and tank saving on worker threads while the form's own thread shows a
' Progress window, using shared fields as the only link between them. Each import routine resets
' statistics, sets ThreadExecuting, starts a worker and disables the form. It then pumps messages
' until the worker sets ShowProgress, and copies ProgVal, UpperLabel and LowerLabel onto the
' Progress form until ThreadExecuting falls. Workers set ShowProgress before they clear
' ThreadExecuting, on success or failure. Afterwards the form thread either handles a cancel or
' refreshes edit data, statistics and drawings. The group box buttons, display checkboxes and zoom
' track bar below redraw the loaded tank.
Imports FloormapVS.LoadSave
Imports System.Threading
Imports System.Math
Imports FloormapVS.FloormapVS

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by the Progress form's Cancel button; the load and import loops read it when the
    ''' worker ends.
    ''' </summary>
    Public cancelled As Boolean
    ''' <summary>
    ''' Set by the import worker when the import succeeded; decides whether the import log is shown.
    ''' </summary>
    Dim import_successful As Boolean
    ''' <summary>
    ''' ShowProgressThread's loop runs DoEvents only when no input or posted message is waiting.
    ''' </summary>
    Private Declare Function GetQueueStatus Lib "user32" (ByVal flags As Integer) As Integer
    ''' <summary>
    ''' Mask of message kinds for GetQueueStatus; the call reports which of these kinds are waiting
    ''' in the thread's queue.
    ''' </summary>
    Const MessageFlag As Integer = &H4FF 'QS_ALLINPUT

    ''' <summary>
    ''' Imports a FM2000 file through the Import2000 worker, then refreshes the form. Unlike the
    ''' other import routines, it does not clear cancelled first, writes no import log and returns
    ''' nothing.
    ''' </summary>
    Public Sub Import2000Process()

        ResetStatisticsData()

        ' The worker runs at Highest priority while this thread only polls and pumps messages.
        Dim importThread As New System.Threading.Thread(AddressOf Import2000)
        importThread.Priority = ThreadPriority.Highest
        ' Set before Start so the polling loop below cannot read a stale False before the worker's
        ' first line runs.
        ThreadExecuting = True
        importThread.Start()

        Dim p As New Progress
        p.Owner = Me

        disableForm()

        ' Waits for the worker to set ShowProgress, pumping messages on every pass: the worker
        ' shows its dialogs on this thread through Invoke.
        While ShowProgress = False
            ' Also ends if the worker failed, because Import2000 sets ShowProgress on every path
            ' before it clears ThreadExecuting.
            Application.DoEvents()
        End While

        ' The timer drives the logo on the Progress form through SetupProgressLogo and is stopped
        ' once the worker has finished.
        Dim tmr As New System.Windows.Forms.Timer
        SetupProgressLogo(p, tmr)

        tmr.Start()

        p.Show()

        While ThreadExecuting = True
            ' Progress is only shown through these copies, made on the form thread every 20 ms.
            ' ProgVal must stay inside the bar's range; the workers here write 40, 60, 80 and 100.
            p.ProgressBar1.Value = ProgVal
            p.Label1.Text = UpperLabel
            p.Label2.Text = LowerLabel

            Application.DoEvents()
            System.Threading.Thread.Sleep(20)
        End While
        tmr.Stop()

        ' Cleared so the next import's first wait loop blocks again until its own worker signals.
        ShowProgress = False

        p.Close()

        ' cancelled comes from the Progress form's Cancel button. Clearing it here keeps it from
        ' carrying into the next load or save.
        If cancelled Then
            importThread.Abort()
            Application.DoEvents()
            Me.Update()
            cancelled = False
            MenuItem1.Enabled = True
        Else

            ' Runs whenever the run was not cancelled, even if the import itself failed.
            CloseTankCompare()
            ClearTankCusotmisation()

        End If

        ' Runs on both the cancel and normal paths. After a cancel it rebuilds views for whatever
        ' tank is still loaded, because LoadFlag is only set by a successful worker.
        If Common.CommonAtt.LoadFlag = True Then
            setProfileText()

            Dim ed As New EditData
            ed.FillRowComboEditData()
            ed.FillTankData()

            SetNorthIndicatorText()

            Dim s As New Statistics
            s.CollectAllPlateStatistics()

            ' enableForm is called with False while a tank is loaded; ImportFMVSdata's handler
            ' passes True when none is.
            enableForm(False)

            Common.CommonAtt.DrawAnnularPlate = False

        End If
        Me.Refresh()
        Me.Update()

    End Sub


    ''' <summary>
    ''' Imports a file through the importFM3 worker and logs the run. It returns True only when the
    ''' run was not cancelled; a cancelled run leaves the default False.
    ''' </summary>
    Public Function ImportFM3DProcess() As Boolean
        ' Cleared before the worker starts, so a stale Cancel from an earlier run cannot abort
        ' this one.
        cancelled = False

        Dim log As New Import_logg
        log.clear_Log()
        log.write_to_log("Importing additional data")

        ' Only this run's worker can set it back to True; it decides below whether the log is
        ' shown.
        import_successful = False

        ResetStatisticsData()

        Dim importThread As New System.Threading.Thread(AddressOf importFM3)
        importThread.Priority = ThreadPriority.Highest
        ThreadExecuting = True
        importThread.Start()

        Dim p As New Progress
        p.Owner = Me

        disableForm()
        ' Unlike Import2000Process, this wait sleeps 15 ms between checks.
        While ShowProgress = False
            Application.DoEvents()
            System.Threading.Thread.Sleep(15)
        End While

        ' Here the Progress form is shown before its logo timer is set up, the reverse of
        ' Import2000Process.
        p.Show()
        Dim tmr As New System.Windows.Forms.Timer
        SetupProgressLogo(p, tmr)

        tmr.Start()

        While ThreadExecuting = True
            p.ProgressBar1.Value = ProgVal
            p.Label1.Text = UpperLabel
            p.Label2.Text = LowerLabel
            Application.DoEvents()
            System.Threading.Thread.Sleep(20)
        End While

        tmr.Stop()

        ShowProgress = False
        p.Close()

        Me.Refresh()

        ' On cancel the form is only re-enabled if a previously loaded tank is still marked as
        ' loaded; otherwise it stays disabled apart from MenuItem1.
        If cancelled Then
            importThread.Abort()
            MenuItem1.Enabled = True
            If Common.CommonAtt.LoadFlag Then
                enableForm(False)
            End If
            cancelled = False

        Else

            CloseTankCompare()
            ClearTankCusotmisation()

            setProfileText()

            Dim ed As New EditData
            ' Failures while filling the edit controls are swallowed so the tank is still drawn.
            Try
                ed.FillRowComboEditData()
                ed.FillTankData()
            Catch ex As Exception
            End Try

            Dim s As New Statistics

            Dim dr As New DefectRectangles
            ' Defect blobs for every plate and annular plate are rebuilt before the surface is
            ' drawn.
            dr.GetDefectBlobs_All_Plates_and_Annulars(False)

            Try
                ' Both surfaces are selected, so the view opens with top and bottom defects
                ' together.
                Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Both
                DrawTankSelectedSide(Common.CommonAtt.CurrentSurface_3D)
                DisplaySelectedSurface()
            Catch
            End Try

            Try
                DrawThumbnail()
            Catch
            End Try

            SetNorthIndicatorText()

            If Common.CommonAtt.LoadFlag Then
                enableForm(False)
            End If

            ' Set before the refresh and log display, so any later exception in this branch still
            ' leaves True as the result.
            ImportFM3DProcess = True
            Me.Refresh()
            Me.Update()

            ' Forces a collection after the import has built and dropped its data.
            GC.Collect()

            Common.CommonAtt.DrawAnnularPlate = False

            ' import_successful is only set by the worker when its import call returned True, so a
            ' failed import shows no log.
            If import_successful Then
                log.write_to_log("Import of available data successful")
                log.Display_Log()
            End If
        End If
    End Function

    ''' <summary>
    ''' Asks for import thresholds, then imports FloormapVS data. Cancelling the threshold dialog
    ''' skips the import but still shows the surface notice.
    ''' </summary>
    Public Sub ImportFMVSdata()
        Try

            Dim i As New Import

            Dim log As New Import_logg
            log.clear_Log()

            ' Only an OK result from the threshold dialog starts the import.
            If i.setThreshold(Me, False) = Windows.Forms.DialogResult.OK Then
                ImportVSProcess()

                ' Annular patches from the previous tank are dropped after a new import, and kept
                ' when the import was cancelled and left that tank loaded.
                If import_successful OrElse Not Common.CommonAtt.LoadFlag Then
                    AnnularPatch.AnnularPatches = Nothing
                End If
                Dim ed As New EditData
                ed.FillRowComboEditData()
                ' The annular plate combo is refilled whether or not the patches were dropped
                ' above.
                FillAnnularComboBoxPlateView(True)
            End If

            ShowVSTopBottomMessage()

        Catch ex As Exception
            ' Any exception re-enables the form: False keeps the loaded-tank state, True is used
            ' when no tank is loaded.
            If Common.CommonAtt.LoadFlag Then
                enableForm(False)
            Else
                enableForm(True)
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Both the classic menu item and the tool strip item start the same import.
    ''' </summary>
    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click, FloormapVSDataToolStripMenuItem.Click

        ImportFMVSdata()
    End Sub
    Public Sub ShowVSTopBottomMessage()
        ' Every defect is reported as a bottom defect after a FloormapVS import until the surface
        ' is changed in Edit Data.
        MessageBox.Show("This reporting software has the capability of discriminating between top surface and bottom surface defects.  As this data has just been imported from the FloormapVS, ALL defects will be reported as bottom defects.  The reported surface can be changed in the 'Edit Data' tab.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub


    ''' <summary>
    ''' Runs the same importVS worker as ImportVSProcess, but redraws the whole tank with DrawTank
    ''' and collects plate statistics instead of rebuilding defect blobs.
    ''' </summary>
    Public Function Import3DProcess() As Boolean
        cancelled = False

        Dim log As New Import_logg
        log.clear_Log()
        log.write_to_log("Importing additional data")

        import_successful = False

        ResetStatisticsData()

        Dim importThread As New System.Threading.Thread(AddressOf importVS)
        importThread.Priority = ThreadPriority.Highest
        ThreadExecuting = True
        importThread.Start()

        Dim p As New Progress
        p.Owner = Me

        disableForm()
        While ShowProgress = False
            Application.DoEvents()
            System.Threading.Thread.Sleep(15)
        End While

        p.Show()
        Dim tmr As New System.Windows.Forms.Timer
        SetupProgressLogo(p, tmr)

        tmr.Start()

        While ThreadExecuting = True
            p.ProgressBar1.Value = ProgVal
            p.Label1.Text = UpperLabel
            p.Label2.Text = LowerLabel
            Application.DoEvents()
            System.Threading.Thread.Sleep(20)
        End While

        tmr.Stop()

        ShowProgress = False
        p.Close()

        Me.Refresh()

        If cancelled Then
            importThread.Abort()
            MenuItem1.Enabled = True
            If Common.CommonAtt.LoadFlag Then
                enableForm(False)
            End If
            cancelled = False

        Else

            CloseTankCompare()
            ClearTankCusotmisation()

            setProfileText()

            Dim ed As New EditData
            Try
                ed.FillRowComboEditData()
                ed.FillTankData()
            Catch ex As Exception
            End Try

            Dim s As New Statistics
            s.CollectAllPlateStatistics()

            Try
                DrawTank()
            Catch
            End Try
            ' Lets paint messages from DrawTank be handled before the thumbnail is drawn.
            Application.DoEvents()
            Try
                DrawThumbnail()
            Catch
            End Try

            ' With fewer than three annular plates, for example the 0 that
            ' reset_AnnularAttributesText leaves, the annular controls are disabled and
            ' RadioButton23 is checked.
            If TankData.Tank.Annular.NoOfPlates < 3 Then

                RadioButton23.Checked = True
                Panel41.Enabled = False
                TrackBar6.Enabled = False
                Button23.Enabled = False
                Label26.Enabled = False
                Panel41.Enabled = False
                Label121.Enabled = False
                Panel46.Enabled = False
                Button34.Enabled = False

                Panel42.Visible = False

            End If

            If Common.CommonAtt.LoadFlag Then
                enableForm(False)
            End If

            Import3DProcess = True
            Me.Refresh()
            Me.Update()

            GC.Collect()

            Common.CommonAtt.DrawAnnularPlate = False

            If import_successful Then
                log.write_to_log("Import of available data successful")
                log.Display_Log()
            End If

            ' The logo is hidden only on the normal path, after the log has been shown.
            HideLogo()
        End If
    End Function


    ''' <summary>
    ''' Imports FloormapVS data through importVS and returns True unless cancelled. Afterwards it
    ''' rebuilds defect blobs, draws both surfaces and disables the annular controls when there are
    ''' fewer than three annular plates.
    ''' </summary>
    Public Function ImportVSProcess() As Boolean
        cancelled = False

        Dim log As New Import_logg
        log.clear_Log()
        log.write_to_log("Importing additional data")

        import_successful = False

        ResetStatisticsData()

        Dim importThread As New System.Threading.Thread(AddressOf importVS)
        importThread.Priority = ThreadPriority.Highest
        ThreadExecuting = True
        importThread.Start()

        Dim p As New Progress
        p.Owner = Me

        disableForm()
        While ShowProgress = False
            Application.DoEvents()
            System.Threading.Thread.Sleep(15)
        End While

        p.Show()
        Dim tmr As New System.Windows.Forms.Timer
        SetupProgressLogo(p, tmr)

        tmr.Start()

        While ThreadExecuting = True
            p.ProgressBar1.Value = ProgVal
            p.Label1.Text = UpperLabel
            p.Label2.Text = LowerLabel
            Application.DoEvents()
            System.Threading.Thread.Sleep(20)
        End While

        tmr.Stop()

        ShowProgress = False
        p.Close()

        Me.Refresh()

        If cancelled Then
            importThread.Abort()
            MenuItem1.Enabled = True
            If Common.CommonAtt.LoadFlag Then
                enableForm(False)
            End If
            cancelled = False

        Else

            CloseTankCompare()
            ClearTankCusotmisation()

            setProfileText()

            Dim ed As New EditData
            Try
                ed.FillRowComboEditData()
                ed.FillTankData()
            Catch ex As Exception
            End Try

            Dim dr As New DefectRectangles
            dr.GetDefectBlobs_All_Plates_and_Annulars(False)

            Try
                Common.CommonAtt.CurrentSurface_3D = Common.SurfaceType.Both
                DrawTankSelectedSide(Common.CommonAtt.CurrentSurface_3D)
                DisplaySelectedSurface()
            Catch
            End Try
            ' Lets the surface drawing repaint before the thumbnail is produced.
            Application.DoEvents()

            Try
                DrawThumbnail()
            Catch
            End Try

            SetNorthIndicatorText()

            If TankData.Tank.Annular.NoOfPlates < 3 Then

                RadioButton23.Checked = True
                Panel41.Enabled = False
                TrackBar6.Enabled = False
                Button23.Enabled = False
                Label26.Enabled = False
                Panel41.Enabled = False
                Label121.Enabled = False
                Panel46.Enabled = False
                Button34.Enabled = False

                Panel42.Visible = False

            End If
            If Common.CommonAtt.LoadFlag Then
                enableForm(False)
            End If

            ImportVSProcess = True
            Me.Refresh()
            Me.Update()

            GC.Collect()

            Common.CommonAtt.DrawAnnularPlate = False

            If import_successful Then
                log.write_to_log("Import of available data successful")
                log.Display_Log()
            End If

            HideLogo()
        End If
    End Function

    ''' <summary>
    ''' Zeroes the annular text boxes and every numeric annular setting, and releases the annular
    ''' polygons and conditions.
    ''' </summary>
    Public Sub reset_AnnularAttributesText()
        TextBox1.Text = "0"
        TextBox2.Text = "0"
        TextBox3.Text = "0"
        RadioButton23.Checked = True

        TankData.Tank.Annular.AngleOffset = 0
        TankData.Tank.Annular.InnerDiameter = 0
        TankData.Tank.Annular.NoOfPlates = 0
        TankData.Tank.Annular.XOffset = 0
        TankData.Tank.Annular.YOffset = 0
        TankData.Tank.Annular.Width = 0
        ' When r is Nothing, only the numeric fields above are reset; Condition and MPI are left
        ' as they are.
        If TankData.Tank.Annular.r Is Nothing Then
        Else
            Try
                ' r is set to Nothing on the next line anyway, so the polygons are released
                ' whatever Clear leaves behind.
                Array.Clear(TankData.Tank.Annular.r, 0, TankData.Tank.Annular.r.Length - 1)
                TankData.Tank.Annular.r = Nothing
                TankData.Tank.Annular.Condition = Nothing
                TankData.Tank.Annular.NoOfPlates = 0
                AnnularNumberTemp = 0
            Catch
            End Try
            Try
                If Not TankData.Tank.Annular.MPI Is Nothing Then
                    ' MPI is emptied in place, not released, so its length survives for the next
                    ' tank.
                    Array.Clear(TankData.Tank.Annular.MPI, 0, TankData.Tank.Annular.MPI.Length)
                End If
            Catch ex As Exception
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Worker thread. Progress runs 40, 60, 80, 100.
    ''' </summary>
    Private Sub Import2000()
        Common.CommonAtt.ThreadExecuting = True
        Reset_AnnularData()
        Dim i As New Import
        Dim success As Boolean
        Try
            ' An exception from the importer is treated like a False result, so the shared flags
            ' below are still set.
            success = i.imp_FM2000()
        Catch ex As Exception
            success = False
        End Try


        If success Then
            reset_AnnularAttributesText()
            LowerLabel = "Data Acquired and analysed successfully"
            ProgVal = 40

            i.RedimNotComments(False)
            i.ReDim_Pictures()
            DisableAddComments()

            Dim A = System.Reflection.Assembly.GetExecutingAssembly
            A.GetManifestResourceNames()

            ' The picture box stretches its image to its own size before the thumbnail is drawn.
            PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage

            ReInitialiseTankNumbering()

            PictureBox1.Refresh()
            Application.DoEvents()
            DrawThumbnail()


            Dim fir As New FillGraphicData
            fir.FillControl(PictureBox1, True, False, False)

            ProgVal = 60


            LowerLabel = "Rendering to screen"
            ProgVal = 80

            Me.Cursor = Cursors.WaitCursor
            ' Set before DrawTank, matching the handlers in this class that only draw while
            ' LoadFlag is True.
            Common.CommonAtt.LoadFlag = True
            DrawTank()

            Me.Cursor = Cursors.Default

            LowerLabel = "Import Complete"
            ProgVal = 100

            Common.CommonAtt.LoadFlag = True
        Else
            Cursor.Current = Cursors.Default
        End If

        ' ShowProgress must be set on every path: the form thread's first wait loop only ends when
        ' it turns True, and its second loop ends on ThreadExecuting.
        ShowProgress = True
        ThreadExecuting = False
    End Sub

    ''' <summary>
    ''' Worker for ImportVSProcess and Import3DProcess. It clears annular data, runs the FloormapVS
    ''' importer and, on success, rebuilds numbering and picture data; all drawing is left to the
    ''' form thread.
    ''' </summary>
    Private Sub importVS()

        Reset_AnnularData()
        Common.CommonAtt.ThreadExecuting = True
        Dim i As New Import
        If i.imp_FMVS Then

            import_successful = True
            ' LoadFlag stays False while arrays are redimensioned, so the checkbox and radio
            ' handlers in this class skip DrawTank meanwhile.
            Common.CommonAtt.LoadFlag = False
            DisableAddComments()
            reset_AnnularAttributesText()
            LowerLabel = "Data Acquired and analysed successfully"

            i.RedimNotComments(False)
            i.ReDim_Pictures()

            ReInitialiseTankNumbering()
            Dim c As New FillGraphicData
            c.FillControl(PictureBox1, True, False, False)

            ProgVal = 60


            LowerLabel = "Rendering to screen"
            ProgVal = 80

            Me.Cursor = Cursors.WaitCursor
            Common.CommonAtt.LoadFlag = True


            Me.Cursor = Cursors.Default

            LowerLabel = "Import Complete"
            ProgVal = 100

            Common.CommonAtt.LoadFlag = True
        Else
            ' On failure only the cursor is reset; import_successful stays False and LoadFlag is
            ' left unchanged.
            Cursor.Current = Cursors.Default
        End If

        ShowProgress = True
        ThreadExecuting = False

    End Sub

    ''' <summary>
    ''' Worker that adds FloormapVS data to the current tank. It keeps the annular data and
    ''' numbering, and draws the thumbnail itself before filling the picture box.
    ''' </summary>
    Private Sub importAdditionVS()

        Common.CommonAtt.ThreadExecuting = True
        Dim i As New Import
        If i.imp_additional_FMVS Then

            Common.CommonAtt.LoadFlag = False
            import_successful = True
            DisableAddComments()
            LowerLabel = "Data Acquired and analysed successfully"
            Application.DoEvents()
            ProgVal = 60

            DrawThumbnail()

            Dim f As New FillGraphicData
            f.FillControl(PictureBox1, True, False, False)

            LowerLabel = "Rendering to screen"
            ProgVal = 80

            Me.Cursor = Cursors.WaitCursor

            Me.Cursor = Cursors.Default

            LowerLabel = "Import Complete"
            ProgVal = 100
            Common.CommonAtt.LoadFlag = True

        Else
            Cursor.Current = Cursors.Default

        End If

        ShowProgress = True
        ThreadExecuting = False

    End Sub
    ''' <summary>
    ''' Same steps as importAdditionVS, but with the additional FM3D importer.
    ''' </summary>
    Private Sub importAddition3D()
        Common.CommonAtt.ThreadExecuting = True
        Dim i As New Import
        If i.imp_additional_FM3D Then

            Common.CommonAtt.LoadFlag = False
            import_successful = True
            DisableAddComments()
            LowerLabel = "Data Acquired and analysed successfully"
            Application.DoEvents()
            ProgVal = 60

            DrawThumbnail()

            Dim f As New FillGraphicData
            f.FillControl(PictureBox1, True, False, False)

            LowerLabel = "Rendering to screen"
            ProgVal = 80

            Me.Cursor = Cursors.WaitCursor

            Me.Cursor = Cursors.Default

            LowerLabel = "Import Complete"
            ProgVal = 100
            Common.CommonAtt.LoadFlag = True

        Else
            Cursor.Current = Cursors.Default

        End If

        ShowProgress = True
        ThreadExecuting = False

    End Sub


    ''' <summary>
    ''' Replaces the annular condition, polygon and track arrays with new two-element arrays (upper
    ''' bound 1, so indices 0 and 1), dropping the previous tank's annular data.
    ''' </summary>
    Public Sub Reset_AnnularData()
        TankData.Tank.Annular.Condition = New Integer(1) {}
        TankData.Tank.Annular.r = New DataStruct.AnnularPoly(1) {}
        TankData.Annular_tracks.Annular = New DataStruct.Annular_tracks(1) {}
    End Sub

    ''' <summary>
    ''' Worker for ImportFM3DProcess. Its steps and flag order match importVS, with the FM3 importer
    ''' in place of the FloormapVS one.
    ''' </summary>
    Private Sub importFM3()


        Reset_AnnularData()
        Common.CommonAtt.ThreadExecuting = True
        Dim i As New Import
        If i.imp_FM3 Then

            import_successful = True
            Common.CommonAtt.LoadFlag = False
            DisableAddComments()
            reset_AnnularAttributesText()
            LowerLabel = "Data Acquired and analysed successfully"

            i.RedimNotComments(False)
            i.ReDim_Pictures()
            ReInitialiseTankNumbering()
            Dim c As New FillGraphicData
            c.FillControl(PictureBox1, True, False, False)

            ProgVal = 60


            LowerLabel = "Rendering to screen"
            ProgVal = 80

            Me.Cursor = Cursors.WaitCursor
            Common.CommonAtt.LoadFlag = True


            Me.Cursor = Cursors.Default

            LowerLabel = "Import Complete"
            ProgVal = 100
            Common.CommonAtt.LoadFlag = True
        Else
            Cursor.Current = Cursors.Default
        End If

        ShowProgress = True
        ThreadExecuting = False

    End Sub

    ''' <summary>
    ''' Worker for SaveTank. A failed save shows its message and the form is still re-enabled.
    ''' </summary>
    Private Sub SaveTankFile()
        Dim s As New Save
        Try
            s.saveTNK()
        Catch ex As Exception
            MessageBox.Show("The tank file could not be saved." & vbNewLine & vbNewLine & ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' On the form's thread, which pumps messages while it waits for this worker.
        Invoke(New MethodInvoker(Sub() enableForm(False)))
        ' Cleared only after Invoke returns, so the form is re-enabled before SaveTank's progress
        ' loop exits.
        ThreadExecuting = False
    End Sub

    ''' <summary>
    ''' Confirms, then saves the tank on a worker while a Progress form without a usable Cancel
    ''' button shows progress. The form is re-enabled at the end in every case.
    ''' </summary>
    Public Sub SaveTank()
        Try
            If MessageBox.Show("Please enter a name for this tank file." & vbNewLine & vbNewLine & "A folder will be created containing " & _
                               "this tank file and all other associated files.", "Northwind Inspection Mapping System", MessageBoxButtons.OKCancel) = System.Windows.Forms.DialogResult.Cancel Then

                ' Cancelling the prompt returns before any thread starts, so ThreadExecuting and
                ' ShowProgress are untouched.
                Exit Sub

            End If
            Dim p As New Progress

            Dim pImport As New System.Threading.Thread(AddressOf SaveTankFile)
            pImport.Priority = ThreadPriority.Normal
            ThreadExecuting = True
            pImport.Start()

            p.Owner = Me
            ' Cancel is disabled for the whole save.
            p.Button1.Enabled = False

            ' saveTNK sets ShowProgress once it starts writing; a cancelled dialog or a refused
            ' overwrite ends the worker without it.
            While ShowProgress = False AndAlso ThreadExecuting
                Application.DoEvents()
            End While

            p.Show()
            ' This loop does not sleep between passes, unlike the import loops.
            While ThreadExecuting = True
                p.ProgressBar1.Value = ProgVal
                p.Label1.Text = UpperLabel
                p.Label2.Text = LowerLabel
                Application.DoEvents()
            End While
            ' The tank is marked as loaded once the save worker has ended, whatever saveTNK did.
            Common.CommonAtt.LoadFlag = True

            ShowProgress = False
            p.Button1.Enabled = True
            p.Close()

            If cancelled Then
                cancelled = False
                enableForm(False)
            End If
        Catch
        End Try
        Try
            ' Runs even when an exception skipped the steps above, so the form is not left
            ' disabled.
            enableForm(False)
        Catch ex As Exception
        End Try
    End Sub


    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click, SaveToolStripMenuItem.Click
        SaveTank()
    End Sub


    Private Sub TabPage1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try

            ' ScrollButton's result replaces the stored expanded state, which is passed back on
            ' the next click, so each click toggles GroupBox1.
            GB1Expanded = ScrollButton(Button1, GroupBox1, 1, GB1Expanded)

            Me.Update()
        Catch
        End Try

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Try
            ' Same toggle for GroupBox2, kept in GB2Expanded.
            GB2Expanded = ScrollButton(Button2, GroupBox2, 2, GB2Expanded)
            Me.Update()
        Catch ex As Exception
        End Try


    End Sub


    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        Try
            ' Same toggle for GroupBox3, kept in GB3Expanded.
            GB3Expanded = ScrollButton(Button3, GroupBox3, 3, GB3Expanded)
            Me.Update()
        Catch

        End Try


    End Sub


    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        Try
            ' Same toggle for GroupBox4, kept in GB4Expanded.
            GB4Expanded = ScrollButton(Button4, GroupBox4, 4, GB4Expanded)
            Me.Update()
        Catch
        End Try


    End Sub


    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged

        ' The setting is only recorded while a tank is loaded, so a toggle made before loading is
        ' not stored.
        If Common.CommonAtt.LoadFlag Then
            ' CBool of CheckState: Unchecked (0) gives False; Checked (1) and Indeterminate (2)
            ' both give True.
            Common.CommonAtt.DrawTracksCheckBox = CBool(CheckBox1.CheckState)

            Me.Cursor = Cursors.WaitCursor

            DrawTank()

            Me.Cursor = Cursors.Default


        End If

    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged


        If Common.CommonAtt.LoadFlag Then

            ' The three numbering-style buttons are only enabled while plate text is switched on.
            If CheckBox2.Checked = True Then
                RadioButton1.Enabled = True
                RadioButton2.Enabled = True
                RadioButton33.Enabled = True
            Else
                RadioButton1.Enabled = False
                RadioButton2.Enabled = False
                RadioButton33.Enabled = False
            End If

            Common.CommonAtt.TextCheck = CBool(CheckBox2.CheckState)

            Me.Cursor = Cursors.WaitCursor

            DrawTank()

            Me.Cursor = Cursors.Default


        End If

    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged

        ' Unlike the checkboxes, the numbering choice is stored even with no tank loaded; only the
        ' redraw waits for LoadFlag.
        If RadioButton1.Checked = True Then
            Panel53.Visible = False
            Panel55.Visible = False

            Common.CommonAtt.RowPlateText = True
            TankData.Tank.RowPlateNumbering = True
            TankData.Tank.RowPlateCUSTOMText = False
            If Common.CommonAtt.LoadFlag Then

                Me.Cursor = Cursors.WaitCursor

                DrawTank()

                Me.Cursor = Cursors.Default
            End If

        End If


    End Sub

    Private Sub Label12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label12.Click

    End Sub

    Private Sub CheckBox3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged

        If Common.CommonAtt.LoadFlag Then
            ' Same gating as CheckBox1: the defect setting and redraw happen only while a tank is
            ' loaded.
            Common.CommonAtt.DefectCheck = CBool(CheckBox3.CheckState)

            Me.Cursor = Cursors.WaitCursor

            DrawTank()

            Me.Cursor = Cursors.Default

        End If

    End Sub

    Private Sub TrackBar1_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll

        ZoomScroll()
        ' The label shows a tenth of the track bar value, for example 25 shows "Zoom Factor: 2.5".
        Label22.Text = "Zoom Factor: " & TrackBar1.Value / 10


    End Sub
    ''' <summary>
    ''' With a tank loaded the scroll ranges are rescaled for the new zoom. Otherwise the track bar
    ''' snaps back to PlateZoomDefault and both zoom factors get a tenth of it. The move path is
    ''' redrawn unless DrawPath is False.
    ''' </summary>
    Private Sub ZoomScroll(Optional ByVal DrawPath As Boolean = True)

        If Common.CommonAtt.LoadFlag Then
            SetMaxAndMin()
        Else
            TrackBar1.Value = PlateZoomDefault
            Common.CommonAtt.ZoomFactor = PlateZoomDefault / 10
            Common.CommonAtt.ZoomFactor_Tank_Temp = Common.CommonAtt.ZoomFactor
        End If

        If DrawPath Then

            DGD.DrawMovePath(PictureBox1, 0, 0)

        End If

    End Sub

    ''' <summary>
    ''' Rescales both scroll bars for the track bar zoom, keeping the view at the same fraction of
    ''' the range. Example: width 800, TotalMaxLength 40000, value 20 gives scale 800 / 40000 * 2 =
    ''' 0.04, range -800..800. An offset of 200 in an old -400..400 range is 0.75 of the way, so it
    ''' becomes 0.75 * 1600 - 800 = 400.
    ''' </summary>
    Sub SetMaxAndMin()

        Common.CommonAtt.ZoomFactor = TrackBar1.Value / 10

        Dim ox As Integer = Common.CommonAtt.HScroll.Value
        Dim oy As Integer = Common.CommonAtt.VScroll.Value


        Dim VMax As Integer = Common.CommonAtt.VScroll.Maximum
        Dim VMin As Integer = Common.CommonAtt.VScroll.Minimum
        Dim HMax As Integer = Common.CommonAtt.HScroll.Maximum
        Dim HMin As Integer = Common.CommonAtt.HScroll.Minimum

        Dim newZoom As Double = TrackBar1.Value / 10
        Dim aScaleH As Double
        aScaleH = PictureBox1.Width / (Common.CommonAtt.TotalMaxLength) * newZoom
        ' Only the horizontal scale is stored; the vertical scale differs only by using the
        ' picture box height.
        Common.CommonAtt.Scale = aScaleH

        Dim aScaleV As Double
        aScaleV = PictureBox1.Height / (Common.CommonAtt.TotalMaxLength) * newZoom

        Dim ScrollRangeX As Double = HMax - HMin
        Dim ScrollPercentageX As Double
        ' The fractions are taken from the old limits, read before they are overwritten below.
        ScrollPercentageX = (Common.CommonAtt.ScrollOffsetX - HMin) / ScrollRangeX

        ' The same variable is reused for the vertical range.
        ScrollRangeX = VMax - VMin
        Dim ScrollPercentageY As Double
        ScrollPercentageY = (Common.CommonAtt.ScrollOffsetY - VMin) / ScrollRangeX

        ' Integer division keeps each limit whole, and the range stays centred on zero.
        Common.CommonAtt.HScroll.Maximum = ((Common.CommonAtt.TotalMaxLength * aScaleH) \ 2)
        Common.CommonAtt.HScroll.Minimum = -((Common.CommonAtt.TotalMaxLength * aScaleH) \ 2)
        Common.CommonAtt.VScroll.Maximum = ((Common.CommonAtt.TotalMaxLength * aScaleV) \ 2)
        Common.CommonAtt.VScroll.Minimum = -((Common.CommonAtt.TotalMaxLength * aScaleV) \ 2)

        Dim ScrollRange As Double
        ScrollRange = Common.CommonAtt.HScroll.Maximum - Common.CommonAtt.HScroll.Minimum
        Common.CommonAtt.ScrollOffsetX = ScrollPercentageX * ScrollRange + Common.CommonAtt.HScroll.Minimum

        ScrollRange = Common.CommonAtt.VScroll.Maximum - Common.CommonAtt.VScroll.Minimum

        Common.CommonAtt.ScrollOffsetY = ScrollPercentageY * ScrollRange + Common.CommonAtt.VScroll.Minimum

        ' Shows the new X and Y offsets on two lines.
        Label7.Text = Common.CommonAtt.ScrollOffsetX & vbNewLine & Common.CommonAtt.ScrollOffsetY


    End Sub


End Class
