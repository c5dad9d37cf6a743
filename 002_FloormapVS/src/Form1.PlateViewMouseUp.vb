' Handles mouse and panel state for the single-plate view, where PictureBox3 shows either a
' regular tank plate (Tank.Row(...).Plates(...)) or an annular plate (AnnularPatch data indexed by
' CommonAtt.AnnularIndex), chosen by CommonAtt.DrawAnnularPlate. A double-click on the tank
' overview in PictureBox1 finds the annular or row/plate under the pointer and switches to the
' Plate_View tab. It then fills that tab's labels through FillPlateData or the annular helpers.
' Mouse-up on PictureBox3 does one of three things: it finishes adding or moving a patch plate, it
' hit-tests patches on right-click to open PlateMenu, or it redraws the plate and its scale boxes.
' The remaining handlers expand or collapse group boxes through ScrollButton2, whose return value
' is stored as the new expanded flag, and they refill the annular-number combo box while
' ComboFillInProgress is set.
Imports System.Data.OleDb
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices.ComTypes
Imports MilaBex
Imports FloormapVS.ExpressionEvaluator
Imports System.IO.IsolatedStorage
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The plate's Operator text split at spaces: the first word is the operator, the last the
    ''' equipment serial.
    ''' </summary>
    Private OperatorEquipment As String()
    ''' <summary>
    ''' True while a combo box is being refilled, so its change handlers do nothing.
    ''' </summary>
    Private ComboFillInProgress As Boolean

    ''' <summary>
    ''' Ends whatever the pointer was doing in the plate view, clearing the shared flags AddPatch,
    ''' PatchMove, PatchPlateMouseDown or PlateMouseDown on the paths that finish an operation. In
    ''' 3D view only the common resets at the top and bottom run. Annular and regular plates take
    ''' parallel branches that differ in where patches are stored, which finalize routine is called
    ''' and how the image is redrawn.
    ''' </summary>
    Private Sub PictureBox3_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBox3.MouseUp
        ' Assigning an empty rectangle removes any cursor confinement. The previous-patch tracking
        ' and the size-exceeded flags are reset so the next drag starts fresh.
        Cursor.Clip = New Rectangle
        PrevPatchMouse = Nothing
        PrevPatchRectangle = Nothing
        HeightExceeds = False
        LengthExceeds = False
        Dim RedoClass As New DrawPlate
        If _3dView = False Then
            ' Finishing a move records the moved patch with CopyCurrentPatchPlate and re-enables
            ' the width/height inputs; otherwise those inputs stay disabled.
            If PatchMove = True Then
                CopyCurrentPatchPlate(CurrentPatch)
                EnablePatchPlateWidthHeight()
                PatchMove = False
            Else
                DisablePatchPlateWidthHeight()
            End If
            ' In add-patch mode a right-button release abandons the add, while any other button
            ' fixes the patch's end point and finalizes its size.
            If AddPatch = True Then
                If CommonAtt.DrawAnnularPlate = True Then
                    If e.Button = System.Windows.Forms.MouseButtons.Right Then
                        'meaning cancel operation
                        'uncheck the button
                        Button40.Text = "Add Patch Plate"
                        EnablePatchPlateWidthHeight()
                        AddPatch = False
                        Exit Sub
                    Else
                        'validate timing for:
                        'start [RIGHT CLICK] -> MOUSE UP
                        Dim NewPatch As New Patch
                        Dim EndPoint As PointF
                        EndPoint = New PointF
                        ' The release position is converted to plate millimetres in annular
                        ' coordinates and stored as the end point. FinalizeAnnularDimensions then
                        ' derives X, Y, Width and Height from the start and end points.
                        EndPoint = NewPatch.Get_Point_In_MM_Annular(e)
                        'get the end point of the patch plate
                        AnnularPatch.AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).EndPt = EndPoint
                        'recalculate patch dimensions
                        'meaning direction relative to end point
                        If NewPatch.FinalizeAnnularDimensions(CurrentPatch) = True Then
                            Label128.Text = "CurrentPatch: " & CurrentPatch
                            Label129.Text = "End Point in " & CommonAtt.UnitTxt & vbCrLf & "X: " & AnnularPatch.AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).X & vbCrLf & "Y: " & AnnularPatch.AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).Y & vbCrLf & "Height: " & AnnularPatch.AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).Height & vbCrLf & "Width: " & AnnularPatch.AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).Width & vbCrLf
                        Else
                            ' When the annular patch cannot be finalized, add mode is cancelled as
                            ' for a right click and nothing is redrawn.
                            Cursor.Clip = New Rectangle
                            PatchPlateMouseDown = False
                            Button40.Text = "Add Patch Plate"
                            AddPatch = False
                            EnablePatchPlateWidthHeight()
                            Exit Sub
                        End If
                        ' The finished size is kept in currValH/currValW and the chosen
                        ' PatchPlateType is stamped on the patch. The patch is copied before the
                        ' annular bitmap and both scale boxes are redrawn.
                        currValH = AnnularPatch.AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).Height
                        currValW = AnnularPatch.AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).Width
                        PatchPlateMouseDown = False
                        AnnularPatch.AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).PatchShape = PatchPlateType
                        CopyCurrentPatchPlate(CurrentPatch)
                        Dim RedoClass1 As New DrawAnnulars
                        CommonAtt.PLATEBMP = RedoClass1.DrawAnnular(PictureBox3, CommonAtt.AnnularScale, CommonAtt.AnnularIndex, False, False).Clone
                        PictureBox3.Image = CommonAttributes.PLATEBMP
                        If CommonAtt.DrawAnnularPlate = True Then
                            RedoClass1.DrawHScale(Me.HorScaleBox)
                            RedoClass1.DrawVScale(Me.VerScaleBox)
                            HorScaleBox.Update()
                            VerScaleBox.Update()
                        End If
                        CommonAtt.PrevAnnularViewX = CommonAtt.AnnularViewX
                        CommonAtt.PrevAnnularViewY = CommonAtt.AnnularViewY
                        PictureBox3.Cursor = PlateCursor
                        Cursor.Clip = New Rectangle
                    End If
                Else
                    Try
                        If e.Button = System.Windows.Forms.MouseButtons.Right Then
                            'meaning cancel operation
                            'uncheck the button
                            Button40.Text = "Add Patch Plate"
                            EnablePatchPlateWidthHeight()
                            AddPatch = False
                            Exit Sub
                        Else
                            'validate timing for:
                            'start [RIGHT CLICK] -> MOUSE UP
                            Dim NewPatch As New Patch
                            Dim EndPoint As PointF
                            EndPoint = New PointF
                            ' Regular plates use Get_Point_In_MM and store the end point on the
                            ' patch of the plate addressed by SinglePlateStruct.PlateCoor. Its Row
                            ' and Plate are 1-based, hence the -1 on both array indices.
                            EndPoint = NewPatch.Get_Point_In_MM(e)
                            'get the end point of the patch plate
                            Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).EndPt = EndPoint

                            'recalculate patch dimensions
                            'meaning direction relative to end point
                            If NewPatch.FinalizeDimensions(CurrentPatch) = True Then
                                Label128.Text = "CurrentPatch: " & CurrentPatch
                                Label129.Text = "End Point in " & CommonAtt.UnitTxt & vbCrLf & "X: " & Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).X & vbCrLf & "Y: " & Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).Y & vbCrLf & "Height: " & Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).Height & vbCrLf & "Width: " & Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).Width & vbCrLf
                            End If
                            currValH = Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).Height
                            currValW = Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).Width
                            Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).PatchShape = PatchPlateType

                            'Update the new history state
                            'by moving the patch plate
                            CopyCurrentPatchPlate(CurrentPatch)
                            'allow patch to be clicked
                            EnablePatchPlateWidthHeight()
                            PatchPlateMouseDown = False
                            RedoClass.OnlyDraw(PictureBox3)
                        End If
                    Catch ex As Exception
                        ' Any exception in the regular add path only clears the patch mouse-down
                        ' flag; AddPatch is still reset at the end of the handler.
                        PatchPlateMouseDown = False
                    End Try
                End If
            Else
                ' Outside add mode the release ends a plate drag. A right click opens PlateMenu,
                ' with the patch commands enabled only when a patch lies under the pointer.
                PlateMouseDown = False
                If e.Button = System.Windows.Forms.MouseButtons.Right Then
                    'Get the PlateMenu to show:
                    Dim myMatrix As System.Drawing.Drawing2D.Matrix = New System.Drawing.Drawing2D.Matrix
                    Dim MouseStart As Point
                    MouseStart = New Point
                    MouseStart.X = e.X
                    MouseStart.Y = e.Y
                    Dim pth2 As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath
                    If CommonAtt.DrawAnnularPlate Then
                        Dim i As Integer
                        Dim rec As Rectangle
                        rec = New Rectangle
                        Try
                            ' Patches are scanned from the highest index down to 1, so the most
                            ' recently added, drawn on top, is selected first; entry 0 is not
                            ' tested. Each millimetre rectangle is scaled to whole pixels, and its
                            ' Y is flipped because annular Y grows upward from the plate bottom.
                            ' For example, with bottom 500, Y 100, height 50 and scale 2,
                            ' rec.Height is 100 and rec.Y is 500 - 200 - 100 = 200.
                            For i = AnnularPatch.AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate.Length - 1 To 1 Step -1
                                'chunks - take the last created first
                                'it is on top of all others
                                'get the proper loction of the current viewable plate
                                rec.Width = AnnularPatch.AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate(i).Width * AnnularStruct.AnnPlate.PlateViewScale
                                rec.Height = AnnularPatch.AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate(i).Height * AnnularStruct.AnnPlate.PlateViewScale
                                rec.X = AnnularStruct.AnnPlate.innerLeft + (AnnularPatch.AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate(i).X * AnnularStruct.AnnPlate.PlateViewScale)
                                rec.Y = AnnularStruct.AnnPlate.bottom - (AnnularPatch.AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate(i).Y * AnnularStruct.AnnPlate.PlateViewScale) - rec.Height
                                pth2.AddRectangle(rec)
                                ' The path is rotated about the rectangle's centre by the patch's
                                ' Rotaton angle in degrees, so the hit test follows the patch's
                                ' rotation.
                                Dim point_center As PointF = New PointF(rec.X + rec.Width / 2, rec.Y + rec.Height / 2)
                                myMatrix.Reset()
                                myMatrix.RotateAt(AnnularPatch.AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate(i).Rotaton, point_center)
                                pth2.Transform(myMatrix)
                                ' A hit makes the patch current, copies it and shows the menu at
                                ' the click point with the three patch items enabled. A miss
                                ' clears the path so the next patch is tested on its own rectangle
                                ' only.
                                If pth2.IsVisible(e.X, e.Y) Then
                                    SelectedPatch = i
                                    Me.MenuItem38.Enabled = True
                                    Me.MenuItem39.Enabled = True
                                    Me.MenuItem107.Enabled = True
                                    CurrentPatch = SelectedPatch
                                    CopyCurrentPatchPlate(CurrentPatch)
                                    Label141.Text = "Selected Patch: " & CurrentPatch
                                    Label141.Update()
                                    PlateMenu.Show(Me.PictureBox3, MouseStart)
                                    Exit Sub
                                Else
                                    MenuItem38.Enabled = False
                                    MenuItem39.Enabled = False
                                    MenuItem107.Enabled = False
                                    pth2.Reset()
                                End If
                            Next i
                        Catch ex As Exception
                        End Try
                        ' Reached when no patch is hit or the scan throws; the menu still opens,
                        ' but with the patch items disabled.
                        Me.MenuItem38.Enabled = False
                        Me.MenuItem39.Enabled = False
                        Me.MenuItem107.Enabled = False
                        Try
                            PlateMenu.Show(Me.PictureBox3, MouseStart)
                        Catch ex As Exception
                        End Try
                        Exit Sub
                    Else
                        Try
                            ' RightContextMenuFlag is set before the scan and is not cleared in
                            ' this handler.
                            CommonAtt.RightContextMenuFlag = True
                            Dim i As Integer
                            Dim rec As Rectangle
                            rec = New Rectangle
                            ' Regular plates place patch rectangles relative to PlateDimens with Y
                            ' growing downward, so no flip is applied; scan order and hit logic
                            ' match the annular branch.
                            For i = Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate.Length - 1 To 1 Step -1
                                'chunks - take the last created first
                                'it is on top of all others
                                'get the proper loction of the current viewable plate
                                rec.X = SinglePlateStruct.PlateCoor.PlateDimens.X + (Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(i).X * SinglePlateStruct.PlateCoor.Scale)
                                rec.Y = SinglePlateStruct.PlateCoor.PlateDimens.Y + (Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(i).Y * SinglePlateStruct.PlateCoor.Scale)
                                rec.Width = Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(i).Width * SinglePlateStruct.PlateCoor.Scale
                                rec.Height = Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(i).Height * SinglePlateStruct.PlateCoor.Scale
                                currValH = Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).Height
                                currValW = Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).Width
                                pth2.AddRectangle(rec)
                                Dim point_center As PointF = New PointF(rec.X + rec.Width / 2, rec.Y + rec.Height / 2)
                                myMatrix.Reset()
                                myMatrix.RotateAt(Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(i).Rotaton, point_center)
                                pth2.Transform(myMatrix)
                                If pth2.IsVisible(e.X, e.Y) Then
                                    SelectedPatch = i
                                    Me.MenuItem38.Enabled = True
                                    Me.MenuItem39.Enabled = True
                                    Me.MenuItem107.Enabled = True
                                    CurrentPatch = SelectedPatch
                                    CopyCurrentPatchPlate(CurrentPatch)
                                    Label141.Text = "Selected Patch: " & CurrentPatch
                                    Label141.Update()
                                    PlateMenu.Show(Me.PictureBox3, MouseStart)
                                    Exit Sub
                                Else
                                    Me.MenuItem38.Enabled = False
                                    Me.MenuItem39.Enabled = False
                                    Me.MenuItem107.Enabled = False
                                    pth2.Reset()
                                End If
                            Next i
                        Catch ex As Exception
                        End Try
                        Me.MenuItem38.Enabled = False
                        Me.MenuItem39.Enabled = False
                        Me.MenuItem107.Enabled = False
                        Try
                            PlateMenu.Show(Me.PictureBox3, MouseStart)
                        Catch ex As Exception
                        End Try
                        Exit Sub
                    End If
                Else
                    ' A non-right release without add mode redraws the view. Annular plates are
                    ' re-rendered into PLATEBMP with their scales and the handler returns; regular
                    ' plates get their scales redrawn and then OnlyDraw.
                    If CommonAtt.DrawAnnularPlate Then
                        Dim RedoClass1 As New DrawAnnulars
                        CommonAtt.PLATEBMP = RedoClass1.DrawAnnular(PictureBox3, CommonAtt.AnnularScale, CommonAtt.AnnularIndex, False, False).Clone
                        PictureBox3.Image = CommonAttributes.PLATEBMP
                        If CommonAtt.DrawAnnularPlate = True Then
                            RedoClass1.DrawHScale(Me.HorScaleBox)
                            RedoClass1.DrawVScale(Me.VerScaleBox)
                            HorScaleBox.Update()
                            VerScaleBox.Update()
                        End If
                        CommonAtt.PrevAnnularViewX = CommonAtt.AnnularViewX
                        CommonAtt.PrevAnnularViewY = CommonAtt.AnnularViewY
                        PictureBox3.Cursor = PlateCursor
                        Cursor.Clip = New Rectangle
                        Exit Sub
                    Else
                        RedoClass.DrawHScale(Me.HorScaleBox)
                        RedoClass.DrawVScale(Me.VerScaleBox)
                        HorScaleBox.Update()
                        VerScaleBox.Update()
                        PictureBox3.Cursor = PlateCursor
                        Cursor.Clip = New Rectangle
                        RedoClass.OnlyDraw(PictureBox3)
                    End If
                End If
            End If
        End If
        ' Each path that reaches here leaves add mode: after a completed add, a regular-plate
        ' redraw, or in 3D view.
        Button40.Text = "Add Patch Plate"
        AddPatch = False
    End Sub

    Private Sub PictureBox5_Click(sender As Object, e As System.EventArgs) Handles PictureBox5.Click

    End Sub

    ''' <summary>
    ''' Collapses GroupBox20 and GroupBox23 if they are expanded, storing the flag ScrollButton2
    ''' returns. It then disables Button39, which is re-enabled by the double-click handler once a
    ''' plate is opened.
    ''' </summary>
    Public Sub DisablePlateControls()
        If GB20Expanded Then
            GB20Expanded = ScrollButton2(Me.Button39, GroupBox20, 20, GB20Expanded)
        End If
        If GB23Expanded Then
            GB23Expanded = ScrollButton2(Me.Button7, GroupBox23, 23, GB23Expanded)
        End If
        If GB20Expanded Then
            GB20Expanded = ScrollButton2(Me.Button39, GroupBox20, 20, GB20Expanded)
        End If
        Me.Button39.Enabled = False
    End Sub
    ''' <summary>
    ''' Re-enables only Button6 and Button7; Button39 is enabled separately when a plate is
    ''' double-clicked.
    ''' </summary>
    Public Sub EnablePlateControls()
        Me.Button6.Enabled = True
        Me.Button7.Enabled = True
    End Sub

    ''' <summary>
    ''' Opens the plate view for the element double-clicked on the tank overview. Annulars are
    ''' searched only when Tank.Annular.IsPlateAbove is true; if one is found, the view switches to
    ''' annular mode and returns. Otherwise SearchRowPlate resolves CommonAtt.Pic1Mouse into
    ''' CommonAtt.cell. Exceptions are swallowed, leaving any steps already done in place.
    ''' </summary>
    Private Sub PictureBox1_DoubleClick(sender As Object, e As System.EventArgs) Handles PictureBox1.DoubleClick
        PictureBox18.Visible = False
        Try
            DisablePatchPlateWidthHeight()
            Dim result As Boolean
            Dim CurrPos As New SearchRowPlate
            If Tank.Annular.IsPlateAbove = True Then
                result = CurrPos.SearchAnnulars(CommonAtt.Pic1Mouse, Me.PictureBox1)
            Else
                result = False
            End If
            If result Then
                CommonAtt.DrawAnnularPlate = True
                TrackBar12.Value = PlateZoomDefault
                Application.DoEvents()
                RadioButton6.Enabled = False
                CommonAtt.DrawAnnularPlate = True
                Me.TabControl1.SelectTab("Plate_View")
                Me.TabControl1.Select()
                'make ring and annular numbers equal and start from 0
                CommonAtt.CurrentAnnular = AnnularNumber - 1
                CommonAtt.annular_ring_number = ring_Number - 1
                TrackBar9.Value = 8 'make them equal
                CommonAtt.AnnularScale = 0.8
                ' AnnularIndex and AnnularIndexLock take the same 0-based annular number. The
                ' annular is then rendered into PLATEBMP, and a separate clone is given to
                ' PictureBox3.
                CommonAtt.AnnularIndex = AnnularNumber - 1

                CommonAtt.AnnularIndexLock = CommonAtt.AnnularIndex
                Dim RedoClass1 As New DrawAnnulars
                CommonAttributes.PLATEBMP = RedoClass1.DrawAnnular(PictureBox3, CommonAtt.AnnularScale, CommonAtt.AnnularIndex, False, False).Clone
                PictureBox3.Image = CommonAttributes.PLATEBMP.Clone
                CommonAtt.DrawAnnularPlate = True
                RedoClass1.DrawHScale(Me.HorScaleBox)
                RedoClass1.DrawVScale(Me.VerScaleBox)
                HorScaleBox.Update()
                VerScaleBox.Update()
                ' Button5 toggles GroupBox5, so it is clicked only when that box is collapsed,
                ' which leaves the box expanded.
                If GB5Expanded = False Then
                    Button5.PerformClick()
                End If
                ' ComboBox13 is given the 1-based annular number before its item list is rebuilt
                ' without resetting that text.
                ComboBox13.Text = (CommonAtt.CurrentAnnular + 1).ToString
                FillAnnularComboBoxPlateView(False)
                Me.Panel39.Visible = False
                Me.Panel40.Visible = True
                UpdatePlateViewAnnularInformation()
                Try
                    ' Failures while redrawing the small tank in PictureBox6 are ignored, so the
                    ' switch to annular view still completes.
                    Dim RedrawSmallTankDrawAnnular As New DrawPlate
                    RedrawSmallTankDrawAnnular.SmallTankDrawControl(PictureBox6)
                Catch ex As Exception

                End Try
                Exit Sub
            Else
                CurrPos.SearchRowPlate(CommonAtt.Pic1Mouse)
            End If
            CommonAtt.CurrRow = CommonAtt.cell.Row
            CommonAtt.CurrPlate = CommonAtt.cell.Plate
            Button39.Enabled = True
            ' Row 0 together with plate 0 is treated as no plate found; Button39 has already been
            ' enabled by then.
            If CommonAtt.CurrRow = 0 AndAlso CommonAtt.CurrPlate = 0 Then
                Exit Sub
            Else
                CommonAtt.DrawAnnularPlate = False
                EnablePlateControls()
                RadioButton6.Enabled = True
                Dim RedoClass As New DrawPlate

                CurrentPlate = CommonAtt.CurrPlate
                CurrentRow = CommonAtt.CurrRow
                ' Scroll positions are zeroed and the view zoomed before FillPlateData(True)
                ' resets the stored PlateCoor position for the new plate.
                CommonAtt.HScrollPlate.Value = 0
                CommonAtt.VScrollPlate.Value = 0
                Dim RefreshPlate As New a2DPlate
                RefreshPlate.Zoom(True)
                FillPlateData(True)
                Try
                    ' Sets the same labels FillPlateData has just set, then refreshes the status
                    ' bar.
                    If Tank.RowPlateNumbering = True Then
                        Label31.Visible = True
                        Label34.Text = CommonAtt.CurrRow.ToString
                        Label35.Text = CommonAtt.CurrPlate.ToString
                    End If
                    If Tank.RowPlateRasterText = True Then
                        Label31.Visible = False
                        Label34.Text = ""
                        Label35.Text = RowPlateNumberingClass.RowPlateToNumber(CommonAtt.CurrRow, CommonAtt.CurrPlate)
                    End If
                    If Tank.RowPlateCUSTOMText = True Then
                        Label31.Visible = False
                        Label34.Text = ""
                        Label35.Text = Tank.Row(CommonAtt.CurrRow - 1).Plates(CommonAtt.CurrPlate - 1).CustomNumbering
                    End If
                    SetRowPlateTextStatusBar(CommonAtt.CurrRow, CommonAtt.CurrPlate)
                    StatusBar1.Update()
                Catch ex As Exception

                End Try

                Me.TabControl1.SelectTab("Plate_View")
                Application.DoEvents()

            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shows a plate's number, operator and equipment, and swaps Panel39 in for Panel40.
    ''' CommonAtt.CurrRow and CurrPlate are 1-based and must name an existing plate, because they
    ''' index Tank.Row and Plates after subtracting 1. With ResetPosition, the zoom, the mouse
    ''' position and all scroll state in PlateCoor return to defaults.
    ''' </summary>
    Public Sub FillPlateData(ByVal ResetPosition As Boolean)
        ' When several numbering flags are true the later block wins, so custom text overrides
        ' raster text, which overrides plain row/plate numbers.
        If Tank.RowPlateNumbering = True Then
            Label31.Visible = True
            Label34.Text = CommonAtt.CurrRow.ToString
            Label35.Text = CommonAtt.CurrPlate.ToString
        End If
        If Tank.RowPlateRasterText = True Then
            Label31.Visible = False
            Label34.Text = ""
            Label35.Text = RowPlateNumberingClass.RowPlateToNumber(CommonAtt.CurrRow, CommonAtt.CurrPlate)
        End If
        If Tank.RowPlateCUSTOMText = True Then
            Label31.Visible = False
            Label34.Text = ""
            Label35.Text = Tank.Row(CommonAtt.CurrRow - 1).Plates(CommonAtt.CurrPlate - 1).CustomNumbering
        End If
        SetRowPlateTextStatusBar(CommonAtt.CurrRow, CommonAtt.CurrPlate)
        Plate_View.Enabled = True
        'Make the empty menu invisible and plate menu visible
        Panel39.Visible = True
        Panel40.Visible = False
        If ResetPosition = True Then
            TrackBar12.Value = PlateZoomDefault
            Application.DoEvents()
            CommonAtt.PlateMouseX = 0 : CommonAtt.PlateMouseY = 0
            PlateCoor.Plate = CommonAtt.CurrPlate
            PlateCoor.Row = CommonAtt.CurrRow
            PlateCoor.VertScroll = 0
            PlateCoor.HorScroll = 0

            PlateCoor.PreviousVScrollBarValue = 0
            PlateCoor.PreviousHScrollBarValue = 0
        End If
        ' The first space-separated word is shown as operator and the last as equipment; "OPR X
        ' 1234" gives OPR and 1234. A single word fills both labels, and an empty string splits
        ' into one empty element, so both labels are blank.
        If Tank.Row(CommonAtt.CurrRow - 1).Plates(CommonAtt.CurrPlate - 1).Operator IsNot Nothing Then
            OperatorEquipment = Tank.Row(CommonAtt.CurrRow - 1).Plates(CommonAtt.CurrPlate - 1).Operator.Split(New Char() {" "c})
            Label161.Text = OperatorEquipment(0)
            Label162.Text = OperatorEquipment(OperatorEquipment.Length - 1)
        Else
            Label161.Text = ""
            Label162.Text = ""
        End If
        ' Labels 171 and 170 mirror the operator and equipment labels.
        Label171.Text = Label161.Text
        Label170.Text = Label162.Text

    End Sub
    ''' <summary>
    ''' Works only in annular mode, refreshing the annular number label, the maximum defect,
    ''' status-bar panel 2 and ComboBox5's start corner.
    ''' </summary>
    Private Sub UpdatePlateViewAnnularInformation()
        If CommonAtt.DrawAnnularPlate Then
            Label114.Text = "Annular Number: " & CommonAtt.AnnularIndex + 1
            GetMaxDefect_Annular()
            Try
                StatusBar1.Panels(2).Text = "Annular: " & (CommonAtt.AnnularIndex + 1).ToString
            Catch ex As Exception

            End Try
            Try
                ' An index past the end of Annular_tracks.Annular falls back to Bottom - Left, and
                ' Exit Try skips the lookup. StartCorner 2 maps to Bottom - Left and 3 to Bottom -
                ' Right; any other value leaves ComboBox5 unchanged.
                If CommonAtt.AnnularIndex >= Annular_tracks.Annular.Length Then
                    ComboBox5.Text = "Bottom - Left"
                    Exit Try
                End If
                Select Case Annular_tracks.Annular(CommonAtt.AnnularIndex).StartCorner
                    Case 2
                        ComboBox5.Text = "Bottom - Left"
                    Case 3
                        ComboBox5.Text = "Bottom - Right"
                End Select
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Renders the current annular at AnnularScale into PLATEBMP, shows a separate clone in
    ''' PictureBox3, marks annular mode and redraws both scale boxes.
    ''' </summary>
    Public Sub DrawAnnularPlate()
        Dim RedoClass As New DrawAnnulars
        CommonAttributes.PLATEBMP = RedoClass.DrawAnnular(PictureBox3, CommonAtt.AnnularScale, CommonAtt.AnnularIndex, False, False).Clone
        PictureBox3.Image = CommonAttributes.PLATEBMP.Clone
        CommonAtt.DrawAnnularPlate = True
        RedoClass.DrawHScale(Me.HorScaleBox)
        RedoClass.DrawVScale(Me.VerScaleBox)
        HorScaleBox.Update()
        VerScaleBox.Update()
    End Sub

    ''' <summary>
    ''' Each group-box button toggles its box through ScrollButton2 and stores the returned expanded
    ''' state back in the matching flag.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As System.EventArgs) Handles Button5.Click
        GB5Expanded = ScrollButton2(Me.Button5, GroupBox5, 5, GB5Expanded)
    End Sub

    Private Sub Button6_Click(sender As Object, e As System.EventArgs) Handles Button6.Click
        GB6Expanded = ScrollButton2(Me.Button6, GroupBox6, 6, GB6Expanded)
    End Sub

    Private Sub Button39_Click(sender As Object, e As System.EventArgs) Handles Button39.Click
        GB20Expanded = ScrollButton2(Me.Button39, GroupBox20, 20, GB20Expanded)
    End Sub

    ''' <summary>
    ''' ComboBox13 is enabled only while RadioButton21 is checked; any exception disables it.
    ''' </summary>
    Private Sub EnableAnnularSelector()
        Try
            If RadioButton21.Checked = True Then
                ComboBox13.Enabled = True
            Else
                ComboBox13.Enabled = False
            End If
        Catch ex As Exception
            ComboBox13.Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' After expanding GroupBox23, the annular selector state is refreshed and the small tank
    ''' overview in PictureBox6 is redrawn, with errors ignored. Collapsing does nothing more.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As System.EventArgs) Handles Button7.Click
        GB23Expanded = ScrollButton2(Me.Button7, GroupBox23, 23, GB23Expanded)
        If GB23Expanded Then
            Try
                EnableAnnularSelector()
                Dim RedrawSmallTankDrawAnnular As New DrawPlate
                RedrawSmallTankDrawAnnular.SmallTankDrawControl(PictureBox6)
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Toggles GroupBox7, then rebuilds the annular list without changing the combo text.
    ''' </summary>
    Private Sub Button25_Click(sender As Object, e As System.EventArgs) Handles Button25.Click
        GB7Expanded = ScrollButton2(Me.Button25, GroupBox7, 7, GB7Expanded)
        FillAnnularComboBoxPlateView(False)
    End Sub

    ''' <summary>
    ''' Rebuilds ComboBox13 with annular numbers 1 to AnnularCount - 1 while ComboFillInProgress is
    ''' true; nothing is done until CommonAtt.LoadFlag is set. AnnularCount is the length of
    ''' Tank.Annular.r, or NoOfPlates if reading r throws. With a count of 4 the items are 1, 2, 3;
    ''' with 1 or less the list stays empty.
    ''' </summary>
    Public Sub FillAnnularComboBoxPlateView(ByVal ResetText As Boolean)
        ComboFillInProgress = True
        If CommonAtt.LoadFlag = False Then
            ComboFillInProgress = False
            Exit Sub
        End If
        Try
            Dim AnnularCount As Integer
            ' When Annular_tracks.Annular is empty, the existing items are kept and only the text
            ' is cleared. If reading that array throws, the outer handler rebuilds the list from
            ' NoOfPlates instead.
            If Annular_tracks.Annular.Length <> 0 Then
                ComboBox13.Items.Clear()
                Try
                    AnnularCount = Tank.Annular.r.Length
                Catch ex As Exception
                    AnnularCount = Tank.Annular.NoOfPlates
                End Try
                If AnnularCount > 1 Then
                    For i = 0 To AnnularCount - 2
                        ComboBox13.Items.Add(i + 1)
                    Next
                    ' ResetText selects the first entry, annular 1.
                    If ResetText Then
                        ComboBox13.Text = ComboBox13.Items(0)
                    End If
                End If
            Else
                ComboBox13.Text = ""
            End If
        Catch ex As Exception
            Try
                Dim AnnularCount As Integer
                AnnularCount = Tank.Annular.NoOfPlates
                ComboBox13.Items.Clear()
                If AnnularCount > 1 Then
                    For i = 0 To AnnularCount - 2
                        ComboBox13.Items.Add(i + 1)
                    Next
                    If ResetText Then
                        ComboBox13.Text = ComboBox13.Items(0)
                    End If
                End If
            Catch
            End Try
        End Try
        ' The flag is cleared on each exit path, including the early LoadFlag return and the
        ' fallback rebuild.
        ComboFillInProgress = False
    End Sub


End Class
