' Runs the comparison of two tank inspections, deletes one vacuum entry from the current plate,
' and opens the wizard. Loading a second tank enables the comparison panels. Moving the mouse over
' PictureBox14 records the row and plate under the pointer in both tanks, and a click there opens
' those two plates side by side. The two plate views share several pieces of state: pan and zoom
' values held in Common.CommonAtt and in CompareOffset, and the global TankData.Tank and
' SinglePlateStruct.PlateCoor, which DrawPriAndSecPlates switches between the primary and
' secondary data for each draw and then restores. Mouse handlers on PictureBox15 and PictureBox16
' either drag the plates together, pan only the secondary view, or pass the pointer position to
' both views.
Imports System.Drawing.Imaging
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Drawing2D
Imports System.Data.SqlClient
Imports System.Messaging
Imports FloormapVS.Form1
Imports FloormapVS.TankData
Imports FloormapVS.Common

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Code Added "

    'Misc Variables
    Public Shared ShowProgress As Boolean

    Friend WithEvents Plate_Comparison As System.Windows.Forms.TabPage
    Friend WithEvents Button11 As System.Windows.Forms.Button 'Tank Comparison
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents Button14 As System.Windows.Forms.Button 'Plate Comparison
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox16 As System.Windows.Forms.GroupBox
#End Region

#Region " Wizard "
    ''' <summary>
    ''' Removes the vacuum at index DeleteLoop by moving every later entry down one place, in both
    ''' the plate's Vacuum array and the drawn Vacs array, then shrinks both arrays by one. The loop
    ''' bound comes from Vacs, so both arrays are shifted over the same index range. Example: with 4
    ''' vacs (qty = 3) and DeleteLoop = 1, entries 2 and 3 move to 1 and 2. On the pass i = 3,
    ''' reading index 4 throws and the empty Catch lets the loop continue. Entry 3 is then zeroed,
    ''' and the ReDim to upper bound 2 leaves three entries.
    ''' </summary>
    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        Dim z As Integer = 1
        Dim qty As Integer
        qty = SinglePlateStruct.PlateCoor.Vacs.Length - z
        For i As Integer = DeleteLoop To qty
            Try
                TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i) = TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i + 1)
                SinglePlateStruct.PlateCoor.Vacs(i) = SinglePlateStruct.PlateCoor.Vacs(i + 1)
            Catch
            End Try
            ' On the final index the last Vacuum slot is zeroed before the ReDim below drops it.
            If i = qty Then
                With TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i)
                    .Side = 0
                    .X1 = 0
                    .X2 = 0
                    .Y1 = 0
                    .Y2 = 0
                End With
            End If
        Next

        ' The upper bound qty - 1 removes exactly one slot, and Preserve keeps the entries already
        ' shifted down.
        ReDim Preserve TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(qty - z)
        ReDim Preserve SinglePlateStruct.PlateCoor.Vacs(qty - z)

        ' Redraws the bare plate in PictureBox11 first, then the remaining vacs are painted over
        ' it onto BarePlate.
        Dim Draw As New DrawPlate
        Draw.DrawVACPlate(Common.CommonAtt.VacRow, Common.CommonAtt.VacPlate, PictureBox11, 7)


        'Draw All vacs
        Dim G As Graphics = Graphics.FromImage(Common.CommonAtt.BarePlate)

        ' qty - 1 is now the last valid index, so this loop covers every remaining vac, drawing
        ' each as a red filled rectangle with a black border.
        For i As Integer = 0 To qty - 1
            G.FillRectangle(Brushes.Red, SinglePlateStruct.PlateCoor.Vacs(i).Rect)
            G.DrawRectangle(Pens.Black, SinglePlateStruct.PlateCoor.Vacs(i).Rect)
        Next
        G.Dispose()
        PictureBox11.BackgroundImage = Common.CommonAtt.BarePlate
    End Sub

    ''' <summary>
    ''' The main form is shown before the wizard, so the owned wizard opens centred on screen above
    ''' it. Any exception from creating or showing the wizard is dropped, which leaves the main form
    ''' open without the wizard.
    ''' </summary>
    Sub OpenWizard()


        Try
            Dim WIZ As New Wizard
            WIZ.Owner = Me
            WIZ.StartPosition = FormStartPosition.CenterScreen
            Me.Show()
            WIZ.Show()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Called from the constructor, before the main window exists: the wizard opens once the
    ''' window is first shown.
    ''' </summary>
    Private Sub StartWizard()
        ' Form.Shown is raised only on the first display, so this handler opens the wizard a
        ' single time even though it is never removed.
        AddHandler Me.Shown, Sub(sender As Object, e As EventArgs) OpenWizard()
    End Sub


#End Region

    ''' <summary>
    ''' Set to True only while Button20_Click runs LoadSecTank, and reset on both the success path
    ''' and the exception path.
    ''' </summary>
    Public Shared LoadComp As Boolean


    ''' <summary>
    ''' Opens the wizard from either the classic menu item or the tool strip item.
    ''' </summary>
    Private Sub MenuItem23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem23.Click, OpenWizardToolStripMenuItem.Click
        OpenWizard()


    End Sub

    Private Sub TrackBar12_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrackBar12.MouseWheel

    End Sub

    ''' <summary>
    ''' Passes the slider value to MinScroll during the drag. The comparison images are redrawn only
    ''' on release, in TrackBar15_MouseUp.
    ''' </summary>
    Private Sub TrackBar15_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar15.Scroll
        Me.MinScroll(TrackBar15.Value)


    End Sub
    ''' <summary>
    ''' Passes the slider value to MaxScroll. TrackBar5_MouseUp later refreshes both tank images and
    ''' the blend.
    ''' </summary>
    Private Sub TrackBar5_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar5.Scroll
        MaxScroll(TrackBar5.Value)
    End Sub

    ''' <summary>
    ''' Each GBnExpanded flag records whether its group box is open. The flag is replaced by the
    ''' value that ScrollComp or ScrollCompPlate returns, and the Close methods read it so that they
    ''' toggle only the boxes that are currently open.
    ''' </summary>
    Dim GB11Expanded As Boolean
    Dim GB12Expanded As Boolean
    Dim GB13Expanded As Boolean
    Dim GB14Expanded As Boolean
    Dim GB15Expanded As Boolean
    Dim GB16Expanded As Boolean
    Dim GB1Expanded As Boolean
    Dim GB2Expanded As Boolean
    Dim GB3Expanded As Boolean
    Dim GB4Expanded As Boolean
    Dim GB5Expanded As Boolean
    Dim GB6Expanded As Boolean
    Dim GB8Expanded As Boolean
    Dim GB10Expanded As Boolean
    Dim GB17Expanded As Boolean
    Dim GB18Expanded As Boolean
    Dim GB19Expanded As Boolean
    Dim GB20Expanded As Boolean
    Dim GB24Expanded As Boolean
    Dim GB26Expanded As Boolean
    Dim GB30Expanded As Boolean
    ''' <summary>
    ''' The heights that the designer code gives GroupBox2, 4, 9, 12, 14 and 16.
    ''' </summary>
    Const GB2Height As Integer = 272
    Const GB4Height As Integer = 304
    Const GB9Height As Integer = 296
    Const GB12Height As Integer = 168
    Const GB14Height As Integer = 96
    Const GB16Height As Integer = 260
    ''' <summary>
    ''' Loads the secondary tank for comparison. If LoadSecTank returns True, all six panel buttons
    ''' are enabled and box 13 is opened. If the load throws, b stays False and the buttons keep
    ''' their current state. The cursor, the form and the tab control are restored on every path.
    ''' </summary>
    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Dim b As Boolean
        Dim RedrawTank As New CompareTank
        Try

            ' LoadComp and DrawCompare are raised only for the duration of the load. They are
            ' cleared in both branches so a failed load cannot leave them set for later drawing.
            LoadComp = True
            Common.CommonAtt.DrawCompare = True
            b = RedrawTank.LoadSecTank(PictureBox14, PictureBox12, PictureBox13)
            LoadComp = False
            Common.CommonAtt.DrawCompare = False
        Catch ex As Exception
            LoadComp = False
            Common.CommonAtt.DrawCompare = False
        End Try

        If b = True Then
            Button11.Enabled = True
            Button12.Enabled = True
            Button13.Enabled = True
            Button14.Enabled = True
            Button15.Enabled = True
            Button16.Enabled = True
            ' PerformClick toggles the box through Button13_Click, so the flag is checked first to
            ' avoid collapsing a box that is already open.
            If GB13Expanded = False Then
                Button13.PerformClick()
            End If
        End If

        ShowProgress = False
        Me.Enabled = True
        TabControl1.Enabled = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
        PictureBox14.Cursor = System.Windows.Forms.Cursors.Default

        enableForm(False)
    End Sub
    ''' <summary>
    ''' Clicking each open button makes its handler collapse that box. The buttons are then disabled
    ''' until Button20 enables them again after a successful load, and both plate images are
    ''' cleared.
    ''' </summary>
    Private Sub ClosePlateCompare()
        If GB14Expanded = True Then Button14.PerformClick()
        If GB15Expanded = True Then Button15.PerformClick()
        If GB16Expanded = True Then Button16.PerformClick()
        Button14.Enabled = False
        Button15.Enabled = False
        Button16.Enabled = False
        PictureBox15.Image = Nothing
        PictureBox16.Image = Nothing
    End Sub
    ''' <summary>
    ''' Closes the tank comparison boxes the same way ClosePlateCompare does, then clears the
    ''' blended tank image.
    ''' </summary>
    Private Sub CloseTankCompare()
        If GB11Expanded = True Then Button11.PerformClick()
        If GB12Expanded = True Then Button12.PerformClick()
        If GB13Expanded = True Then Button13.PerformClick()
        Button11.Enabled = False
        Button12.Enabled = False
        Button13.Enabled = False
        PictureBox14.Image = Nothing

    End Sub
    Private Sub ClearTankCusotmisation()
        Common.CommonAtt.BMPWithoutShapes = Nothing
    End Sub
    ''' <summary>
    ''' The tab is matched by its caption text, so renaming the "Tank Comparison" tab stops this
    ''' handler from acting.
    ''' </summary>
    Private Sub RadioButton18_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton18.CheckedChanged
        If RadioButton18.Checked = True And TabControl1.SelectedTab.Text = "Tank Comparison" Then ShowNormalDiscontinuitiesOptions(DrawType.DrawTankComparison)


    End Sub

    ''' <summary>
    ''' RadioButton17 selects max-defect mode (CompMaxDefecs True), while RadioButton18 or
    ''' RadioButton37 clears it. Both cases refresh PictureBox12 and PictureBox13 with the same
    ''' arguments. If none of the three is checked, nothing is redrawn.
    ''' </summary>
    Sub RedrawComparisonTank()
        Dim RedrawTank As New CompareTank
        If RadioButton18.Checked = True Or RadioButton37.Checked = True Then
            Common.CommonAtt.CompMaxDefecs = False
            RedrawTank.Refresh(PictureBox12, PictureBox13, True, True)
        ElseIf RadioButton17.Checked = True Then
            Common.CommonAtt.CompMaxDefecs = True
            RedrawTank.Refresh(PictureBox12, PictureBox13, True, True)
        End If
    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both checking and unchecking, so every change to RadioButton17
    ''' triggers a redraw.
    ''' </summary>
    Private Sub RadioButton17_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton17.CheckedChanged
        RedrawComparisonTank()
    End Sub

    ''' <summary>
    ''' Each tank panel button passes its own box and number to ScrollComp and stores the returned
    ''' open/closed state back in its flag.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        GB11Expanded = Me.ScrollComp(Button11, GroupBox11, 11, GB11Expanded)
    End Sub

    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        GB12Expanded = Me.ScrollComp(Button12, GroupBox12, 12, GB12Expanded)
    End Sub

    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        GB13Expanded = Me.ScrollComp(Button13, GroupBox13, 13, GB13Expanded)
    End Sub
    ''' <summary>
    ''' The plate panel buttons use ScrollCompPlate instead, in the same pattern.
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        GB14Expanded = Me.ScrollCompPlate(Button14, GroupBox14, 14, GB14Expanded)
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        GB15Expanded = Me.ScrollCompPlate(Button15, GroupBox15, 15, GB15Expanded)
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        GB16Expanded = Me.ScrollCompPlate(Button16, GroupBox16, 16, GB16Expanded)

    End Sub
    ''' <summary>
    ''' Shows CompareOffset, the pan between the two plate views. It changes when the right button
    ''' drags in PictureBox16 and returns to 0,0 after a zoom.
    ''' </summary>
    Private Sub UpdateOffsetLabels()
        Label192.Text = "X: " & CompareOffset.X.ToString
        Label193.Text = "Y: " & CompareOffset.Y.ToString
    End Sub
    ''' <summary>
    ''' Hides the pointer over both plate boxes and records 16 in InPictureBox. That value decides
    ''' which view receives the raw pointer position and which receives the offset-shifted one.
    ''' </summary>
    Private Sub PictureBox16_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox16.MouseEnter
        Cursor_Hide()
        InPictureBox = 16
    End Sub

    Private Sub Cursor_Hide()
        PictureBox16.Cursor = BlankCursor
        PictureBox15.Cursor = BlankCursor


    End Sub

    ''' <summary>
    ''' Only resets InPictureBox to 0. The UpdateComparePlateView methods then skip both of their
    ''' per-box branches but still refresh their picture box.
    ''' </summary>
    Private Sub Cursor_Show()
        InPictureBox = 0
    End Sub

    Public Declare Function SetCursorPos Lib "user32" (ByVal x As Long, ByVal y As Long) As Long


    ''' <summary>
    ''' Takes screen coordinates. CInt throws if either value is outside the Integer range.
    ''' </summary>
    Public Sub SetMousePos(ByVal xPos As Long, ByVal yPos As Long)

        System.Windows.Forms.Cursor.Position = New Point(CInt(xPos), CInt(yPos))
    End Sub

    ''' <summary>
    ''' CompMouseDown is set on PictureBox15 MouseDown and cleared on its MouseUp. PriMouseHasMoved
    ''' suppresses the context menu after a right-button drag.
    ''' </summary>
    Private CompMouseDown As Boolean
    Private CompMouseHasMoved As Boolean
    Private PriMouseHasMoved As Boolean

    ''' <summary>
    ''' Set immediately before GetPlateInfo, GetSecPlateInfo, Pic15Mouse and Pic16Mouse are called.
    ''' It holds the pointer position already shifted into the coordinates of the view being
    ''' updated.
    ''' </summary>
    Private CurrentMousePos As Point
    Private CurrentMousePosNoOffset As Point

    Private Pic15MouseMoveFlag As Boolean
    Private Pic16MouseMoveFlag As Boolean

    ''' <summary>
    ''' Pixel shift of the secondary view relative to the primary one: a point (x, y) in
    ''' PictureBox16 matches (x - X, y - Y) in PictureBox15.
    ''' </summary>
    Private CompareOffset As Point
    Private InPictureBox As Integer
    ''' <summary>
    ''' Leaves early if the pointer has not moved since the last event from either plate box,
    ''' because both boxes share CompMouseX/Y. The last position is stored at the end even after an
    ''' exception, so the next delta is measured from this event.
    ''' </summary>
    Private Sub PictureBox16_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox16.MouseMove

        If Common.CommonAtt.CompMouseX = e.X And Common.CommonAtt.CompMouseY = e.Y Then Exit Sub

        Try
            If CompMouseDown Then
                If e.Button = MouseButtons.Right Then
                    'Current mouse action is panning.
                    CompareOffset.X += e.X - Common.CommonAtt.CompMouseX
                    ' Right-drag pans only the secondary view. Example: last (100,50), now
                    ' (110,45), offset (0,0) gives (10,-5).
                    CompareOffset.Y += e.Y - Common.CommonAtt.CompMouseY
                    CompMouseHasMoved = True

                    UpdateComparePlateViewSecondary(e)
                    UpdateOffsetLabels()
                Else    'Lines Below,currently moves plates with cursor when clicked

                    ' Confines the pointer to the box while dragging. The clip is released in
                    ' PictureBox15_MouseUp.
                    Cursor.Clip = PictureBox16.RectangleToScreen(PictureBox16.ClientRectangle)
                    'Current mouse action is moving the plates together.
                    Common.CommonAtt.CompPlateOffsetX = (e.X - Common.CommonAtt.CompMouseX) + Common.CommonAtt.CompPlateOffsetX
                    ' Any other held button moves both plates together by the pointer delta, and
                    ' both plates are then redrawn.
                    Common.CommonAtt.CompPlateOffsetY = (e.Y - Common.CommonAtt.CompMouseY) + Common.CommonAtt.CompPlateOffsetY

                    DrawPriAndSecPlates()
                End If
            Else
                UpdateComparePlateViewPrimary(e)
                UpdateComparePlateViewSecondary(e)
            End If
        Catch ex As Exception

        End Try

        Common.CommonAtt.CompMouseX = e.X
        Common.CommonAtt.CompMouseY = e.Y
    End Sub


    ''' <summary>
    ''' Does nothing until a comparison is loaded and PictureBox14_Click has made a plate available.
    ''' When the pointer is in PictureBox16, CompareOffset is subtracted to map it into primary
    ''' coordinates. Example: offset (10,-5) and pointer (110,45) give (100,50). CurrentMousePos is
    ''' assigned again after GetPlateInfo, so Pic15Mouse receives the mapped point whatever
    ''' GetPlateInfo leaves in it.
    ''' </summary>
    Public Sub UpdateComparePlateViewPrimary(e As MouseEventArgs)
        If Common.CommonAtt.ComparisonLoaded = True Then
            If Common.CommonAtt.SinglePlateAvailable = True Then
                If InPictureBox = 15 Then
                    CurrentMousePos = New Point(e.X, e.Y)
                    GetPlateInfo()
                    CurrentMousePos = New Point(e.X, e.Y)
                    Pic15Mouse()

                End If
                If InPictureBox = 16 Then
                    CurrentMousePos = New Point(e.X - CompareOffset.X, e.Y - CompareOffset.Y)
                    GetPlateInfo()
                    CurrentMousePos = New Point(e.X - CompareOffset.X, e.Y - CompareOffset.Y)
                    Pic15Mouse()
                End If

                PictureBox15.Update()
                Pic15MouseMoveFlag = True
                PrevMousePos = e
            End If
        End If
    End Sub

    ''' <summary>
    ''' The mirror of the primary update. In PictureBox15 the offset is added to reach secondary
    ''' coordinates, and the unshifted point is also kept in CurrentMousePosNoOffset. In
    ''' PictureBox16 the raw point is used.
    ''' </summary>
    Public Sub UpdateComparePlateViewSecondary(e As MouseEventArgs)
        If Common.CommonAtt.ComparisonLoaded = True Then
            If Common.CommonAtt.SinglePlateAvailable = True Then
                If InPictureBox = 15 Then
                    CurrentMousePos = New Point(e.X + CompareOffset.X, e.Y + CompareOffset.Y)
                    CurrentMousePosNoOffset = New Point(e.X, e.Y)
                    GetSecPlateInfo()
                    CurrentMousePos = New Point(e.X + CompareOffset.X, e.Y + CompareOffset.Y)
                    CurrentMousePosNoOffset = New Point(e.X, e.Y)
                    Pic16Mouse()
                End If
                If InPictureBox = 16 Then
                    CurrentMousePos = New Point(e.X, e.Y)
                    GetSecPlateInfo()
                    CurrentMousePos = New Point(e.X, e.Y)
                    Pic16Mouse()
                End If

                PictureBox16.Update()
                Pic16MouseMoveFlag = True
                PrevMousePos = e
            End If
        End If
    End Sub

    ''' <summary>
    ''' The same DrawPRIPlate call draws both plates by switching globals around it. The current
    ''' PlateCoor is parked in TempPlate and the primary plate data is loaded and drawn into
    ''' PictureBox15. Then Tank is switched to SecTank, with the entry tank parked in TEMP_Tank, and
    ''' the secondary plate is drawn into PictureBox16. After each draw the possibly changed
    ''' PlateCoor is written back to PriPlate or SecPlate. Both draws use TrackBar16.Value, and the
    ''' parked values are restored at the end.
    ''' </summary>
    Public Sub DrawPriAndSecPlates()


        Dim Draw As New DrawPlate
        SinglePlateStruct.TempPlate = SinglePlateStruct.PlateCoor 'Temp storage for tank variables
        SinglePlateStruct.PlateCoor = SinglePlateStruct.PriPlate 'Reload Primary Variables
        Draw.DrawPRIPlate(Common.CommonAtt.PriCurrRow, Common.CommonAtt.PriCurrPlate, PictureBox15, TrackBar16.Value) 'Draw Primary using pri vars
        SinglePlateStruct.PriPlate = SinglePlateStruct.PlateCoor 'Update the pri vars with any changes made to the structure while loading
        ' PLATEBMP is captured straight after each draw, before the second draw reuses it.
        Common.CommonAtt.PRIcompPlate = Common.CommonAttributes.PLATEBMP
        SinglePlateStruct.PlateCoor = Nothing

        ' The primary draw used the Tank present on entry. That tank is kept in TEMP_Tank and put
        ' back below.
        TankData.TEMP_Tank = Nothing
        TankData.TEMP_Tank = TankData.Tank
        TankData.Tank = Nothing
        TankData.Tank = TankData.SecTank
        SinglePlateStruct.PlateCoor = SinglePlateStruct.SecPlate 'Reload Safe Variables
        Draw.DrawPRIPlate(Common.CommonAtt.SecCurrRow, Common.CommonAtt.SecCurrPlate, PictureBox16, TrackBar16.Value) 'Draw Safe using safe vars
        SinglePlateStruct.SecPlate = SinglePlateStruct.PlateCoor ' update the safe vars with any changes made to the structure while loading
        Common.CommonAtt.SECcompPlate = Common.CommonAttributes.PLATEBMP


        PictureBox15.BackgroundImage = Common.CommonAtt.PRIcompPlate
        PictureBox16.BackgroundImage = Common.CommonAtt.SECcompPlate


        SinglePlateStruct.PlateCoor = SinglePlateStruct.TempPlate 'reload tank variables into current vars

        TankData.Tank = TankData.TEMP_Tank

        PictureBox16.Update()
        PictureBox15.Update()


    End Sub

    ''' <summary>
    ''' Plate comparison context menu: shows the chosen surface on both compared plates.
    ''' </summary>
    Private Sub ComparePlateSurface_Click(sender As Object, e As EventArgs) Handles ShowTopAndBottomToolStripMenuItem.Click, ShowTopToolStripMenuItem.Click, ShowBottomToolStripMenuItem.Click, IdentifyTopAndBottomToolStripMenuItem.Click
        ' Both is the default for ShowTopAndBottom. The other three items override it, and both
        ' plates are then redrawn so each shows the chosen surface.
        Dim Surface As SurfaceType = SurfaceType.Both
        If sender Is ShowTopToolStripMenuItem Then Surface = SurfaceType.Top
        If sender Is ShowBottomToolStripMenuItem Then Surface = SurfaceType.Bottom
        If sender Is IdentifyTopAndBottomToolStripMenuItem Then Surface = SurfaceType.IdentifyTopBottom
        SelectedSufrace(Surface)
        DrawPriAndSecPlates()
    End Sub


    Private Sub TrackBar4_Scroll(sender As Object, e As EventArgs) Handles TrackBar4.Scroll
        DrawTransparancy_Tank()

    End Sub

    ''' <summary>
    ''' Paints the primary tank image at full opacity, then the secondary image stretched to the box
    ''' with its alpha scaled by TrackBar4.Value / 100. The result is drawn straight onto
    ''' PictureBox14's surface through CreateGraphics, so a repaint of the box can erase it.
    ''' </summary>
    Public Sub DrawTransparancy_Tank()
        Dim g As System.Drawing.Graphics
        g = PictureBox14.CreateGraphics()

        Dim img1 As Bitmap = New Bitmap(PictureBox14.Width, PictureBox14.Height)
        Dim g1 As System.Drawing.Graphics
        g1 = System.Drawing.Graphics.FromImage(img1)

        g1.DrawImage(Common.CommonAtt.PRIcompBMP, 0, 0)

        Dim matrixArray As Single()() = New Single(4)() {}
        matrixArray(0) = New Single() {1, 0, 0, 0, 0}
        matrixArray(1) = New Single() {0, 1, 0, 0, 0}
        matrixArray(2) = New Single() {0, 0, 1, 0, 0}
        ' Identity matrix except the alpha diagonal. Example: a slider value of 40 multiplies
        ' every secondary pixel's alpha by 0.4.
        matrixArray(3) = New Single() {0, 0, 0, CSng(TrackBar4.Value / 100), 0}
        matrixArray(4) = New Single() {0, 0, 0, 0, 1}
        Dim colorMatrix As System.Drawing.Imaging.ColorMatrix = New ColorMatrix(matrixArray)
        Dim rect As System.Drawing.Rectangle
        rect = New Rectangle
        rect.X = 0
        rect.Y = 0
        rect.Width = PictureBox14.Width
        rect.Height = PictureBox14.Height
        Dim imgAttribute As System.Drawing.Imaging.ImageAttributes = New ImageAttributes()

        imgAttribute.SetColorMatrix(colorMatrix, ColorMatrixFlag.[Default], ColorAdjustType.Bitmap)

        ' The secondary image is scaled to the box size, while the primary was drawn at its
        ' natural size from the origin.
        g1.DrawImage(Common.CommonAtt.SECcompBMP, rect, 0, 0, Common.CommonAtt.SECcompBMP.Width, Common.CommonAtt.SECcompBMP.Height, GraphicsUnit.Pixel, imgAttribute)
        g.DrawImage(img1, 0, 0)
        imgAttribute.Dispose()
        g1.Dispose()
        g.Dispose()
        img1.Dispose()
        img1 = Nothing
    End Sub


    ''' <summary>
    ''' On release, both tank images are refreshed and the blend is redrawn at the current opacity.
    ''' </summary>
    Private Sub TrackBar15_MouseUp(sender As Object, e As MouseEventArgs) Handles TrackBar15.MouseUp
        Dim RedrawTank As New CompareTank
        RedrawTank.Refresh(PictureBox12, PictureBox13, False, False)
        TrackBar4_Scroll(sender, New System.EventArgs())
    End Sub
    Private Sub TrackBar5_MouseUp(sender As Object, e As MouseEventArgs) Handles TrackBar5.MouseUp
        Dim RedrawTank As New CompareTank
        RedrawTank.Refresh(PictureBox12, PictureBox13, False, False)
        DrawTransparancy_Tank()
    End Sub
    ''' <summary>
    ''' Opens the plate comparison for the row and plate last recorded by PictureBox14_MouseMove.
    ''' The Or lets it proceed when either the row or the plate is non-zero. It resets the drag
    ''' offsets, draws both plates, opens boxes 15 and 16, and only then sets SinglePlateAvailable,
    ''' which enables the pointer updates. Errors are dropped and the cursors are still reset.
    ''' </summary>
    Private Sub PictureBox14_Click(sender As Object, e As EventArgs) Handles PictureBox14.Click
        If Common.CommonAtt.ComparisonLoaded = True Then
            Try
                If Common.CommonAtt.PriCurrRow <> 0 Or Common.CommonAtt.PriCurrPlate <> 0 Then
                    Common.CommonAtt.CompPlateOffsetX = 0
                    Common.CommonAtt.CompPlateOffsetY = 0
                    ' Setting Value in code does not raise Scroll, so TrackBar16_Scroll's
                    ' rescaling does not run here. Only the draw receives this zoom value.
                    TrackBar16.Value = 5

                    Dim draw As New DrawPlate
                    ' The tab is looked up by the key "Plate_Comparison", so that key must match
                    ' the tab page's name.
                    TabControl1.SelectedTab = TabControl1.TabPages.Item("Plate_Comparison")
                    TabControl1.Select()

                    Me.DrawPriAndSecPlates()
                    StatusBar1.Panels(0).Text = ""
                    StatusBar1.Panels(1).Text = ""
                    StatusBar1.Panels(2).Text = ""
                    Me.Cursor = System.Windows.Forms.Cursors.Default

                    If GB15Expanded = False Then
                        Button15.PerformClick()
                    End If

                    If GB16Expanded = False Then
                        Button16.PerformClick()
                    End If

                    Common.CommonAtt.SinglePlateAvailable = True
                    TankData.Tank = Nothing
                    ' DrawPriAndSecPlates has already restored Tank from TEMP_Tank, so this
                    ' assignment leaves the same tank in place.
                    TankData.Tank = TankData.TEMP_Tank

                    Label146.Text = "Tank: " & TankData.PriTank.TankID & vbNewLine & "Date: " & TankData.PriTank.InspDate & vbNewLine & "Row: " & Common.CommonAtt.PriCurrRow & vbTab & "Plate: " & Common.CommonAtt.PriCurrPlate
                    Label145.Text = "Tank: " & TankData.SecTank.TankID & vbNewLine & "Date: " & TankData.SecTank.InspDate & vbNewLine & "Row: " & Common.CommonAtt.SecCurrRow & vbTab & "Plate: " & Common.CommonAtt.SecCurrPlate
                End If
            Catch ex As Exception
            End Try

            Me.Cursor = System.Windows.Forms.Cursors.Default
            PictureBox14.Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Hit-tests the same point against both tanks' layouts and stores each result as the current
    ''' row and plate for the click. The status bar position is the pixel value divided by Scale and
    ''' rounded to one decimal. Example: X 250 with Scale 2.5 shows 100.
    ''' </summary>
    Private Sub PictureBox14_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox14.MouseMove
        If Common.CommonAtt.ComparisonLoaded = True Then
            Dim MouseCellRowPlate As Cell = PRICompSearchRowPlate(e)
            Dim Row As Integer = MouseCellRowPlate.Row
            Dim Plate As Integer = MouseCellRowPlate.Plate
            Common.CommonAtt.PriCurrPlate = Plate
            Common.CommonAtt.PriCurrRow = Row
            StatusBar1.Panels(1).Text = "Priamry Tank -- Row:" & Row & "    Plate:" & Plate
            Dim MouseCellRowPlate2 As Cell = SECCompSearchRowPlate(e)
            Dim Row2 As Integer = MouseCellRowPlate2.Row
            Dim Plate2 As Integer = MouseCellRowPlate2.Plate
            Common.CommonAtt.SecCurrPlate = Plate2
            Common.CommonAtt.SecCurrRow = Row2
            StatusBar1.Panels(2).Text = "Secondary Tank -- Row:" & Row2 & "    Plate:" & Plate2
            StatusBar1.Panels(0).Text = "From plate reference " &
                "X:" & Measure_Display(Math.Round(e.X / Common.CommonAtt.Scale, 1)) & Common.CommonAtt.UnitTxt & ", " &
                "Y:" & Measure_Display(Math.Round(e.Y / Common.CommonAtt.Scale, 1)) & Common.CommonAtt.UnitTxt
        End If
    End Sub

    ''' <summary>
    ''' Scans every plate rectangle of the primary layout, edges included, and returns 1-based row
    ''' and plate numbers at the first full hit. If LoadFlag is off or nothing matches, the Cell is
    ''' returned as created. Row is set as soon as the vertical band matches, so a point between
    ''' plates can return a row whose plate was never set. A row whose PlateArr access throws stops
    ''' the whole scan.
    ''' </summary>
    Public Function PRICompSearchRowPlate(e As MouseEventArgs) As Cell
        Dim Result As Cell
        Dim FoundCell As New Cell()
        Result = FoundCell
        If Common.CommonAtt.LoadFlag = True Then
            Dim MouseY = e.Y
            Dim Load As New GraphicsData
            For i = 0 To GraphicsData.ComparasonTankPRI.Row.Length - 1
                Dim PlateArrQty As Integer
                Try
                    PlateArrQty = GraphicsData.ComparasonTankPRI.Row(i).PlateArr.Length - 1
                Catch ex As Exception
                    Exit For
                End Try

                For p = 0 To PlateArrQty
                    If e.Y >= GraphicsData.ComparasonTankPRI.Row(i).PlateArr(p).PlateRect.Top Then
                        If e.Y <= GraphicsData.ComparasonTankPRI.Row(i).PlateArr(p).PlateRect.Bottom Then
                            FoundCell.Row = i + 1


                            If e.X >= GraphicsData.ComparasonTankPRI.Row(i).PlateArr(p).PlateRect.Left Then
                                If e.X <= GraphicsData.ComparasonTankPRI.Row(i).PlateArr(p).PlateRect.Right Then
                                    FoundCell.Plate = p + 1
                                    Result = FoundCell
                                    GoTo Done
                                End If
                            End If
                        End If
                    End If

                Next
            Next
        End If
DONE:
        Return Result
    End Function
    ''' <summary>
    ''' Same search as PRICompSearchRowPlate, run over the secondary layout, so the two tanks can
    ''' map one pointer position to different rows and plates.
    ''' </summary>
    Public Function SECCompSearchRowPlate(e As MouseEventArgs) As Cell
        Dim Result As Cell
        Dim FoundCell As New Cell()
        Result = FoundCell
        If Common.CommonAtt.LoadFlag = True Then
            Dim MouseY = e.Y
            Dim Load As New GraphicsData
            For i = 0 To GraphicsData.ComparasonTankSEC.Row.Length - 1
                Dim PlateArrQty As Integer
                Try
                    PlateArrQty = GraphicsData.ComparasonTankSEC.Row(i).PlateArr.Length - 1
                Catch ex As Exception
                    Exit For
                End Try

                For p = 0 To PlateArrQty
                    If e.Y >= GraphicsData.ComparasonTankSEC.Row(i).PlateArr(p).PlateRect.Top Then
                        If e.Y <= GraphicsData.ComparasonTankSEC.Row(i).PlateArr(p).PlateRect.Bottom Then
                            FoundCell.Row = i + 1


                            If e.X >= GraphicsData.ComparasonTankSEC.Row(i).PlateArr(p).PlateRect.Left Then
                                If e.X <= GraphicsData.ComparasonTankSEC.Row(i).PlateArr(p).PlateRect.Right Then
                                    FoundCell.Plate = p + 1
                                    Result = FoundCell
                                    GoTo Done
                                End If
                            End If
                        End If
                    End If

                Next
            Next
        End If
DONE:
        Return Result
    End Function


    Private Sub Label81_Click(sender As Object, e As EventArgs) Handles Label81.Click

    End Sub

    ''' <summary>
    ''' Rescales both plates to TrackBar16 and keeps the scroll position proportional. NewScale is
    ''' the box width divided by the primary plate's length, times the slider value / 100. Both bars
    ''' get the new range ±half the scaled length, and each old position is mapped across. Example:
    ''' old range -300..300 at 60 (60 + 300 = 360 from the minimum) and new range -150..150 give 0.5
    ''' × 360 − 150 = 30. Any exception ends the handler with the remaining steps skipped.
    ''' </summary>
    Private Sub TrackBar16_Scroll(sender As Object, e As EventArgs) Handles TrackBar16.Scroll
        Try
            Dim Vdraw As New DrawPlate
            'Modify Plate zoom of all sizing 
            Dim CompPlateOffsetX1 = HScrollBar3.Value
            Dim CompPlateOffsetY1 = VScrollBar3.Value - VScrollBar3.Minimum
            Dim CompPlateOffsetX2 = CompPlateOffsetX1 - HScrollBar3.Minimum
            Dim VscrollBarMax = VScrollBar3.Maximum
            Dim VscrollBarMin = VScrollBar3.Minimum
            Dim HscrollBarMax = HScrollBar3.Maximum
            Dim HscrollBarMin = HScrollBar3.Minimum

            Dim factor = TrackBar16.Value / 100
            Dim PlateLength As Integer = CInt(TankData.Tank.Row(Common.CommonAtt.PriCurrRow - 1).Plates(Common.CommonAtt.PriCurrPlate - 1).PlateLength)
            ' PlateLength * NewScale equals the box width times factor. For example, a 600-pixel
            ' box with TrackBar16 = 100 gives factor 1 and a scroll range of -300..300.
            Dim NewScale = PictureBox15.Width / PlateLength * factor           'Added for new scaling algorithm

            'set the individual scales
            SinglePlateStruct.PriPlate.Scale = NewScale
            SinglePlateStruct.SecPlate.Scale = NewScale

            HScrollBar3.Minimum = -(PlateLength * NewScale) / 2
            HScrollBar3.Maximum = (PlateLength * NewScale) / 2
            VScrollBar3.Minimum = -(PlateLength * NewScale) / 2
            VScrollBar3.Maximum = (PlateLength * NewScale) / 2


            ' An old range of 0..0 would make the divisor below zero, so its width is treated as
            ' 1.
            If VscrollBarMax = 0 And VscrollBarMin = 0 Then VscrollBarMax = 1
            If HscrollBarMax = 0 And HscrollBarMin = 0 Then HscrollBarMax = 1

            Dim VBarRange As Double = (VScrollBar3.Maximum - VScrollBar3.Minimum) / (VscrollBarMax - VscrollBarMin)
            Dim HBarRange As Double = (HScrollBar3.Maximum - HScrollBar3.Minimum) / (HscrollBarMax - HscrollBarMin)

            Dim VPos As Integer = CInt(VBarRange * CompPlateOffsetY1 + VScrollBar3.Minimum)
            Dim HPos As Integer = CInt(HBarRange * CompPlateOffsetX2 + HScrollBar3.Minimum)


            VScrollBar3.Value = VPos
            HScrollBar3.Value = HPos
            Common.CommonAtt.CompPlateOffsetX = HPos
            Common.CommonAtt.CompPlateOffsetY = VPos

            ' The new vertical position is copied to PriPlate before VertPRIPlateScroll is called.
            ' The redraw that follows then uses the new scale and offsets, and CompareOffset is
            ' cleared so both views line up again.
            Dim Move As New MovePlate
            SinglePlateStruct.PriPlate.VertScroll = VScrollBar3.Value

            Move.VertPRIPlateScroll()

            'Redraw the plate in its new size

            Me.DrawPriAndSecPlates()


            CompareOffset.X = 0
            CompareOffset.Y = 0
            Me.UpdateOffsetLabels()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub PictureBox15_Click(sender As Object, e As EventArgs) Handles PictureBox15.Click

    End Sub

    ''' <summary>
    ''' Records the press point so the first drag delta in MouseMove is measured from here.
    ''' </summary>
    Private Sub PictureBox15_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox15.MouseDown
        Common.CommonAtt.CompMouseX = e.X
        Common.CommonAtt.CompMouseY = e.Y
        PictureBox15.Cursor = Cursors.Hand
        CompMouseDown = True


    End Sub

    ''' <summary>
    ''' A right click without dragging opens the surface context menu at the pointer. A right drag
    ''' sets PriMouseHasMoved, which suppresses the menu. Every release resets the drag state and
    ''' frees the cursor clip.
    ''' </summary>
    Private Sub PictureBox15_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox15.MouseUp
        If e.Button = MouseButtons.Right And PriMouseHasMoved = False Then
            ContextMenuPlateCompare.Show(PictureBox15.PointToScreen(e.Location))
        End If

        PriMouseHasMoved = False
        PictureBox15.Cursor = Nothing
        CompMouseDown = False
        Cursor.Clip = Nothing
    End Sub

    ''' <summary>
    ''' Unlike PictureBox16, this box has no pan-only mode: any held button moves both plates
    ''' together. Example: CompPlateOffsetX 20, last x 100 and new x 112 give 32. With no button
    ''' held, the pointer only updates both views.
    ''' </summary>
    Private Sub PictureBox15_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox15.MouseMove
        If Common.CommonAtt.CompMouseX = e.X And Common.CommonAtt.CompMouseY = e.Y Then Exit Sub

        Try
            If CompMouseDown Then
                If e.Button = MouseButtons.Right Then
                    PriMouseHasMoved = True

                End If
                Cursor.Clip = PictureBox15.RectangleToScreen(PictureBox15.ClientRectangle)
                'Current mouse action is moving the plates together.
                Common.CommonAtt.CompPlateOffsetX = (e.X - Common.CommonAtt.CompMouseX) + Common.CommonAtt.CompPlateOffsetX
                Common.CommonAtt.CompPlateOffsetY = (e.Y - Common.CommonAtt.CompMouseY) + Common.CommonAtt.CompPlateOffsetY

                DrawPriAndSecPlates()
            Else
                UpdateComparePlateViewPrimary(e)
                UpdateComparePlateViewSecondary(e)
            End If
        Catch ex As Exception
        End Try

        Common.CommonAtt.CompMouseX = e.X
        Common.CommonAtt.CompMouseY = e.Y
    End Sub
End Class
