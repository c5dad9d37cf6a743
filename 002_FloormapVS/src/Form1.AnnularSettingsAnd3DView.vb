' Keeps the annular ring settings panel and the tank data in step, and drives the status bar, the
' 2D/3D layout switch, zooming, closing and defect summaries for the main form.
' AnnularSettingsRetrive copies one ring's settings into TextBox1–3, TrackBar6 and RadioButton21.
' The key and scroll handlers send edits back through AnnularSettingsApply, which resizes the
' ring's Condition and r arrays and redraws. Ring 1 always maps to TankData.Tank.Annular, and
' every higher ring maps into TankData.Outer_Annulars. The 3D view runs a message-pumping loop in
' StartWindowed until bRunning is cleared by the 2D button or by closing.
Imports System.ComponentModel

Imports System.IO
Imports FloormapVS.DataStruct
Imports System.Drawing.Drawing2D
Imports FloormapVS.Common
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.Media
Imports System.Messaging

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One-based ring under the pointer, read by Pic1MouseMoveThread: 1 selects the inner annular,
    ''' and any larger value indexes Outer_Annulars at ring_Number - 2.
    ''' </summary>
    Public ring_Number As Integer
    ''' <summary>
    ''' Read, never set, by the view switch handlers to decide whether Button25 must be clicked to
    ''' toggle the group layout.
    ''' </summary>
    Private GB7Expanded As Boolean
    Private GB23Expanded As Boolean
    ''' <summary>
    ''' One-based plate within the ring, so Condition is indexed at AnnularNumber - 1.
    ''' </summary>
    Public Shared AnnularNumber As Integer
    ''' <summary>
    ''' Pixel point that pointer distances are measured from when CommonAtt.ShowReference is on.
    ''' </summary>
    Private RefPosition As Point
    ''' <summary>
    ''' Pointer position captured on PictureBox4 MouseDown and reset to 0 on MouseUp.
    ''' </summary>
    Private PrevMouse3DY As Integer
    Private PrevMouse3DX As Integer
    ''' <summary>
    ''' Last plate count accepted from TextBox1, after the minimum of 3 has been applied.
    ''' </summary>
    Public Shared AnnularNumberTemp As Integer

    Public Settings As Common.Settings
    ''' <summary>
    ''' Loop flag for StartWindowed; clearing it from the 2D button or Form1_Closing ends the 3D
    ''' message loop.
    ''' </summary>
    Private bRunning As Boolean
    ''' <summary>
    ''' Chooses the layout in Resize2D3Dcontrols: False for 2D only, True for the split 3D/2D view.
    ''' </summary>
    Private _3dView As Boolean
    ''' <summary>
    ''' True only between MouseDown and MouseUp on PictureBox4.
    ''' </summary>
    Private AllowRotate As Boolean

#Region "Public Ring Vars"

#End Region

    ''' <summary>
    ''' This is a demo version and has no data saving
    ''' </summary>
    Public Shared DEMO As Boolean
    ''' <summary>
    ''' The Floormap 2000 Plus edition: its title, serial screen and wizard layout, without the VS
    ''' menus.
    ''' </summary>
    Public Shared TWO_THOUSAND_PLUS As Boolean

    ''' <summary>
    ''' Shows the capped maximum loss of the current annular, written by GetMaxDefect_Annular.
    ''' </summary>
    Friend WithEvents Label164 As System.Windows.Forms.Label
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    ''' <summary>
    ''' TextBox1, TextBox2 and TextBox3 hold the plate count, width and inner diameter in display
    ''' units, and TrackBar6 holds the angle offset.
    ''' </summary>
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TrackBar6 As System.Windows.Forms.TrackBar
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Status bar update for the pointer over PictureBox1. An annular hit, checked only when
    ''' annular plates are drawn above, wins and returns early. Otherwise the row and plate are
    ''' found and the coordinates are shown. Every exception is swallowed, so a failed lookup leaves
    ''' the previous text.
    ''' </summary>
    Private Sub Pic1MouseMoveThread()
        Dim SearchRowPlate As New SearchRowPlate
        Try

            If (TankData.Tank.Annular.IsPlateAbove) Then
                If SearchRowPlate.SearchAnnulars(CommonAtt.Pic1Mouse, PictureBox1) Then
                    If ring_Number > 1 Then
                        ' Example: ring 3, annular 5 reads Outer_Annulars.Annular(1).Condition(4).
                        StatusBar1.Panels(2).Text = "Ring " & CStr(ring_Number) + ", Annular A" + CStr(AnnularNumber) + ", Condition: " & CStr(TankData.Outer_Annulars.Annular(ring_Number - 2).Condition(AnnularNumber - 1)) + "%"
                    Else
                        StatusBar1.Panels(2).Text = "Ring " & CStr(ring_Number) + ", Annular A" + CStr(AnnularNumber) + ", Condition: " & CStr(TankData.Tank.Annular.Condition(AnnularNumber - 1)) + "%"
                    End If
                    ' Leaving here keeps the row/plate search from overwriting the annular text
                    ' and leaves panels 0 and 1 unchanged.
                    Exit Sub
                End If
            End If

            ' The hit is returned through CommonAtt.cell, not as a return value.
            SearchRowPlate.SearchRowPlate(CommonAtt.Pic1Mouse)
            Dim CurrentRow As Integer = CommonAtt.cell.Row
            Dim CurrentPlate As Integer = CommonAtt.cell.Plate


            If CommonAtt.ShowReference Then
                ' Pixel offsets divided by Scale give real units rounded to whole numbers.
                ' Example: pointer X 250, reference X 150, Scale 2 gives 50.
                Dim HorizDistance As Double = Math.Round((CommonAtt.Pic1Mouse.X - RefPosition.X) / CommonAtt.Scale, 0)
                Dim VertDistance As Double = Math.Round((CommonAtt.Pic1Mouse.Y - RefPosition.Y) / CommonAtt.Scale, 0)
                ' Only the size of the offset is shown, so a point 50 units left of the reference
                ' reads the same as one 50 units right.
                If VertDistance < 0 Then
                    VertDistance = VertDistance * -1
                End If
                If HorizDistance < 0 Then
                    HorizDistance = HorizDistance * -1
                End If
                Try
                    ' Absolute coordinates are rounded to CommonAtt.dp decimals before
                    ' Measure_Display converts them for display.
                    StatusBar1.Panels(0).Text = "X:" & CStr(Measure_Display(Math.Round(CommonAtt.Pic1Mouse.X / CommonAtt.Scale, CommonAtt.dp))) & " " & CommonAtt.UnitTxt & ",    Y:" & CStr(Measure_Display(Math.Round(CommonAtt.Pic1Mouse.Y / CommonAtt.Scale, CommonAtt.dp))) & CommonAtt.UnitTxt
                    StatusBar1.Panels(1).Text = "Position from Reference, X:" & CStr(Measure_Display(HorizDistance)) & " " & CommonAtt.UnitTxt & ",  Y:" & CStr(Measure_Display(VertDistance)) & CommonAtt.UnitTxt
                    SetRowPlateTextStatusBar(CurrentRow, CurrentPlate)
                Catch
                End Try
            Else
                Try
                    StatusBar1.Panels(0).Text = "X:" & CStr(Measure_Display(Math.Round(CommonAtt.Pic1Mouse.X / CommonAtt.Scale, CommonAtt.dp))) & " " & CommonAtt.UnitTxt & ",   Y:" & CStr(Measure_Display(Math.Round(CommonAtt.Pic1Mouse.Y / CommonAtt.Scale, CommonAtt.dp))) & CommonAtt.UnitTxt
                    SetRowPlateTextStatusBar(CurrentRow, CurrentPlate)
                Catch
                End Try
            End If

        Catch ex As Exception

        End Try
        SearchRowPlate = Nothing
    End Sub


    ''' <summary>
    ''' Writes the panel values into the selected ring, resizes its per-plate arrays and redraws the
    ''' tank. annular_ring uses the same zero-based numbering as CommonAtt.annular_ring_number. In
    ''' the inner branch, non-numeric text throws to the caller, while in the outer branch the
    ''' exception is swallowed and DrawTank still runs.
    ''' </summary>
    Private Sub AnnularSettingsApply(ByVal annular_ring As Integer, ByVal resetNumberOfAnnulars As Boolean)
        If TextBox1.Text = "" Then TextBox1.Text = "0"
        If TextBox2.Text = "" Then TextBox2.Text = "0"
        If TextBox3.Text = "" Then TextBox3.Text = "0"

        Dim annularImport As New Import
        If annular_ring = 0 Then

            TankData.Tank.Annular.IsPlateAbove = RadioButton21.Checked
            ' For the inner ring, the plate count changes only when the caller asks for it. For
            ' outer rings it is always rewritten from the panel.
            If resetNumberOfAnnulars = True Then
                ' RadioButton22 forces the default of 3 plates whatever TextBox1 holds.
                If RadioButton22.Checked = True Then
                    TankData.Tank.Annular.NoOfPlates = 3
                Else
                    TankData.Tank.Annular.NoOfPlates = Convert.ToInt32(TextBox1.Text)
                End If
            End If
            TankData.Tank.Annular.AngleOffset = TrackBar6.Value
            ' Stored sizes are in millimetres, so display-unit text is converted before storing.
            TankData.Tank.Annular.Width = Measure_ConvertToMM(Convert.ToDouble((TextBox2.Text)))

            TankData.Tank.Annular.InnerDiameter = Measure_ConvertToMM(Convert.ToDouble((TextBox3.Text)))
            Me.Cursor = Windows.Forms.Cursors.WaitCursor

            ' NoOfPlates is used as the upper bound, so 6 plates give indices 0 to 6. Existing
            ' conditions and plate records are kept, new slots take defaults, and shrinking drops
            ' the tail.
            ReDim Preserve TankData.Tank.Annular.Condition(TankData.Tank.Annular.NoOfPlates)
            ReDim Preserve TankData.Tank.Annular.r(TankData.Tank.Annular.NoOfPlates)
            ' Called after the arrays change so the picture storage follows the new plate count.
            annularImport.ReDim_Pictures()

        Else
            Try

                ' annular_ring is zero-based: ring 1 (0) is the inner annular in TankData.Tank.Annular.
                ' Ring n above 1 lives at Outer_Annulars.Annular(n - 2), so ring 2 (1) is element 0.
                Dim outer_ring_number As Integer = annular_ring - 1
                If RadioButton22.Checked = True Then
                    TankData.Outer_Annulars.Annular(outer_ring_number).NoOfPlates = 3
                Else
                    TankData.Outer_Annulars.Annular(outer_ring_number).NoOfPlates = Convert.ToInt32(TextBox1.Text)
                End If
                TankData.Outer_Annulars.Annular(outer_ring_number).IsPlateAbove = RadioButton21.Checked

                TankData.Outer_Annulars.Annular(outer_ring_number).AngleOffset = TrackBar6.Value
                TankData.Outer_Annulars.Annular(outer_ring_number).Width = Measure_ConvertToMM(Convert.ToDouble((TextBox2.Text)))

                TankData.Outer_Annulars.Annular(outer_ring_number).InnerDiameter = Measure_ConvertToMM(Convert.ToDouble((TextBox3.Text)))

                ' Same resize as the inner ring, applied to this outer ring's arrays.
                ReDim Preserve TankData.Outer_Annulars.Annular(outer_ring_number).Condition(TankData.Outer_Annulars.Annular(outer_ring_number).NoOfPlates)
                ReDim Preserve TankData.Outer_Annulars.Annular(outer_ring_number).r(TankData.Outer_Annulars.Annular(outer_ring_number).NoOfPlates)
                annularImport.ReDim_Pictures()
                Me.Cursor = Windows.Forms.Cursors.WaitCursor

            Catch ex As Exception

            End Try
        End If
        ' Redrawn on both paths, including after a swallowed failure in the outer branch.
        DrawTank()
        Me.Cursor = Windows.Forms.Cursors.Default
    End Sub


    ''' <summary>
    ''' Loads one ring's stored settings into the panel and also sets CommonAtt.DrawAnnularPlate
    ''' from IsPlateAbove. If AngleOffset lies outside TrackBar6's range, the assignment throws and
    ''' the later text boxes keep their old values, because the exception is swallowed.
    ''' </summary>
    Private Sub AnnularSettingsRetrive(ByVal annular_ring As Integer)
        Try
            ' annular_ring is zero-based: ring 1 (0) reads the inner annular, and any other ring
            ' reads Outer_Annulars at annular_ring - 1.
            If annular_ring = 0 Then
                RadioButton21.Checked = TankData.Tank.Annular.IsPlateAbove
                CommonAtt.DrawAnnularPlate = RadioButton21.Checked
                ' The integer plate count is turned into text by implicit conversion.
                TextBox1.Text = TankData.Tank.Annular.NoOfPlates
                TrackBar6.Value = CInt(TankData.Tank.Annular.AngleOffset)
                TextBox2.Text = (Measure_Display(TankData.Tank.Annular.Width))
                TextBox3.Text = (Measure_Display(TankData.Tank.Annular.InnerDiameter))

            Else
                Dim outer_ring_number As Integer = annular_ring - 1

                RadioButton21.Checked = TankData.Outer_Annulars.Annular(outer_ring_number).IsPlateAbove
                CommonAtt.DrawAnnularPlate = RadioButton21.Checked
                TextBox1.Text = TankData.Outer_Annulars.Annular(outer_ring_number).NoOfPlates
                TrackBar6.Value = CInt(TankData.Outer_Annulars.Annular(outer_ring_number).AngleOffset)
                TextBox2.Text = (Measure_Display(TankData.Outer_Annulars.Annular(outer_ring_number).Width))
                TextBox3.Text = (Measure_Display(TankData.Outer_Annulars.Annular(outer_ring_number).InnerDiameter))

            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Full redraw once dragging ends, since Scroll only draws the light-weight annular move
    ''' preview.
    ''' </summary>
    Private Sub TrackBar6_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrackBar6.MouseUp
        DrawTank()
    End Sub

    ''' <summary>
    ''' Live angle preview while TrackBar6 is dragged: the offset is stored in the ring named by
    ''' TextBox33 and only the annular layer is redrawn.
    ''' </summary>
    Private Sub TrackBar6_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar6.Scroll

        ' The Graphics is created on the control and disposed at the end of the handler.
        Dim g As Graphics = PictureBox1.CreateGraphics
        Try


            ' TextBox33 is one-based. Example: "3" sets annular_ring_number 2, which writes
            ' Outer_Annulars.Annular(1). Non-numeric text skips the update, but the preview still
            ' draws.
            Dim annular_ring As Integer = Convert.ToInt32(TextBox33.Text)
            CommonAtt.annular_ring_number = annular_ring - 1

            If CommonAtt.annular_ring_number = 0 Then
                TankData.Tank.Annular.AngleOffset = TrackBar6.Value

            Else
                Try
                    Dim outer_ring_number As Integer = CommonAtt.annular_ring_number - 1
                    TankData.Outer_Annulars.Annular(outer_ring_number).AngleOffset = TrackBar6.Value
                Catch ex As Exception

                End Try
            End If

        Catch ex As Exception

        End Try
        Dim DGD As New DrawGraphicData
        DGD.DrawControlAnnularMove(g, PictureBox1)

        g.Dispose()
    End Sub


    ''' <summary>
    ''' Enter commits a new plate count for the current ring, but only after a tank is loaded.
    ''' Non-numeric text is ignored silently.
    ''' </summary>
    Private Sub TextBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        If e.KeyCode = Keys.Enter Then
            If CommonAtt.LoadFlag = True Then
                Try

                    Dim temp_Number As Integer = Convert.ToInt32(TextBox1.Text)
                    ' Counts below 3 are raised to 3 and written back to TextBox1 before applying,
                    ' because AnnularSettingsApply reads the box again. Example: "2" becomes 3.
                    If temp_Number < 3 Then
                        MessageBox.Show("Minimum number of annulars is 3")
                        temp_Number = 3
                        TextBox1.Text = CStr(3)
                    End If
                    AnnularNumberTemp = temp_Number
                    AnnularSettingsApply(CommonAtt.annular_ring_number, True)
                    ' Refreshes the annular combo box so it lists the new number of plates.
                    FillAnnularComboBoxPlateView(True)

                Catch ex As Exception
                End Try

            End If
        End If


    End Sub


    Private Sub TextBox2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyUp
        If e.KeyCode = Keys.Enter Then
            If CommonAtt.LoadFlag = True Then
                Try
                    ' The converted value is not used. The conversion fails on non-numeric text,
                    ' so the message appears before anything is applied.
                    Dim n As Integer = CInt(Measure_ConvertToMM(Convert.ToDouble((TextBox2.Text))))
                    ' Passing True also reapplies the plate count from TextBox1 along with the new
                    ' width.
                    AnnularSettingsApply(CommonAtt.annular_ring_number, True)
                Catch ex As Exception
                    MsgBox("Non-Numeric value", MsgBoxStyle.Exclamation, "Milabex Inspection Mapping System")
                End Try
            End If
        End If
    End Sub

    Private Sub TextBox3_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyUp
        If e.KeyCode = Keys.Enter Then
            If CommonAtt.LoadFlag = True Then
                Try
                    ' Same numeric check as TextBox2, done before the inner diameter is applied.
                    Dim n As Integer = CInt(Measure_ConvertToMM(CDbl(TextBox3.Text)))
                    AnnularSettingsApply(CommonAtt.annular_ring_number, True)
                    Dim FillGraphicData As New FillGraphicData
                    ' Rebuilds the graphic data for the new diameter, then redraws the tank and
                    ' the thumbnail at the adjusted zoom.
                    FillGraphicData.FillControl(PictureBox1, True, False, False)
                    DrawTank()
                    ZoomChangeThumbnailZoom()
                    DrawThumbnail()

                Catch ex As Exception
                    MsgBox("Non-Numeric value", MsgBoxStyle.Exclamation, "Milabex Inspection Mapping System")
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resets the slider and TankData.Tank.Annular's offset to 0, whichever ring is currently
    ''' selected.
    ''' </summary>
    Private Sub Button23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button23.Click
        TrackBar6.Value = 0
        TankData.Tank.Annular.AngleOffset = 0
        DrawTank()
    End Sub

    ''' <summary>
    ''' Switches to the 2D view: it stops the 3D loop, lays out the 2D controls and re-zooms the
    ''' plate.
    ''' </summary>
    Private Sub RadioButton5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton5.CheckedChanged


        If RadioButton5.Checked = True Then

            If GB23Expanded = True Then
                ' Button25 toggles the expanded group layout, so it is clicked only when that
                ' group is currently expanded.
                Button25.PerformClick()
            End If
            ' Clearing the flag lets a running StartWindowed loop, still on the stack under
            ' RadioButton6's handler, return.
            bRunning = False

            If CommonAtt.LoadFlag = True Then
                _3dView = False
                Resize2D3Dcontrols()

                Dim a2DPlate As New a2DPlate
                a2DPlate.Zoom(True)
                a2DPlate = Nothing

            End If

            If GB7Expanded = True Then
                Button25.PerformClick()
            End If


        End If

    End Sub

    ''' <summary>
    ''' Switches to the 3D view. Both radio buttons stay disabled during setup and are re-enabled by
    ''' StartWindowed.
    ''' </summary>
    Private Sub RadioButton6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton6.CheckedChanged

        If RadioButton6.Checked = True Then

            If CommonAtt.LoadFlag = True Then

                RadioButton5.Enabled = False
                RadioButton6.Enabled = False
                Button25.Enabled = True

                _3dView = True
                bRunning = True
                Resize2D3Dcontrols()

                Dim PlateToXY As New PlateToXY
                ' The current row and plate are one-based in CommonAtt and passed zero-based here.
                PlateToXY.XYtoTrackDistance(CommonAtt.CurrRow - 1, CommonAtt.CurrPlate - 1, 20)
                Dim platedimensions As New XYStruct
                Dim platesize As Integer = XYStruct.PatchPlate.Coors.Length



                Dim a2DPlate As New a2DPlate
                a2DPlate.Zoom(True)
                a2DPlate = Nothing
                Dim plateDrawing As New DrawPlate
                ' Draws the current plate into PictureBox3, the lower half of the split layout.
                plateDrawing.OnlyDraw(PictureBox3)
                plateDrawing = Nothing

                ' Does not return until bRunning is cleared, so the GB7Expanded check below runs
                ' only after the 3D session ends, when a tank is loaded.
                StartWindowed()


            End If
            ' Expands the group via Button25 if it is collapsed.
            If GB7Expanded = False Then

                Button25.PerformClick()
            End If

        End If

    End Sub
    ''' <summary>
    ''' Blocks the caller in a loop that keeps processing window messages, so the form stays
    ''' responsive while 3D mode is active. It exits only when bRunning becomes False.
    ''' </summary>
    Public Sub StartWindowed()
        Application.DoEvents()
        bRunning = True
        CommonAtt.a3DWindowed = True
        RadioButton5.Enabled = True
        RadioButton6.Enabled = True
        While bRunning

            Application.DoEvents()

        End While
    End Sub
    ''' <summary>
    ''' Sets the same flags as StartWindowed for full-screen mode, but pumps messages once and
    ''' returns without looping.
    ''' </summary>
    Public Sub StartFull()
        bRunning = True
        CommonAtt.a3DWindowed = False
        RadioButton5.Enabled = True
        RadioButton6.Enabled = True
        Application.DoEvents()
        Me.Update()

    End Sub

    ''' <summary>
    ''' Lays out the scale bars, corner panel and plate picture inside the tab control's bounds,
    ''' with 10 extra pixels of height. In 3D mode, PictureBox4 takes the top half of the usable
    ''' height.
    ''' </summary>
    Public Sub Resize2D3Dcontrols()

        Dim r As Rectangle
        r.X = TabControl1.Location.X
        r.Y = TabControl1.Location.Y
        r.Width = TabControl1.Width
        r.Height = TabControl1.Height + 10


        If _3dView = False Then
            PictureBox4.Visible = False

            HorScaleBox.Top = 0
            ' The horizontal scale leaves room on the right for the vertical scale and Button28,
            ' with a 16-pixel margin.
            HorScaleBox.Width = r.Right - 16 - PictureBox3.Location.X - VerScaleBox.Width - Button28.Width
            VerScaleBox.Top = HorScaleBox.Bottom
            VerScaleBox.Left = HorScaleBox.Right
            VerScaleBox.Height = r.Bottom - 16 - StatusBar1.Height - HorScaleBox.Height

            ' Panel21 fills the corner square where the two scale bars meet.
            Panel21.Top = HorScaleBox.Top
            Panel21.Left = VerScaleBox.Left
            Panel21.Height = HorScaleBox.Height
            Panel21.Width = VerScaleBox.Width
            PictureBox3.Top = HorScaleBox.Bottom
            PictureBox3.Width = HorScaleBox.Width
            PictureBox3.Height = VerScaleBox.Height

        Else
            If _3dView = True Then
                PictureBox4.Visible = True

                PictureBox4.Top = 0
                PictureBox4.Width = r.Right - 16 - PictureBox4.Location.X
                ' Usable height excludes the margin and the status bar. Example: bottom 700,
                ' status bar 22 gives (700 - 16 - 22) / 2 = 331 pixels for the 3D picture.
                PictureBox4.Height = CInt((r.Bottom - 16 - StatusBar1.Height) / 2)
                HorScaleBox.Top = PictureBox4.Bottom
                HorScaleBox.Width = r.Right - 16 - PictureBox3.Location.X - VerScaleBox.Width - Button28.Width
                VerScaleBox.Top = HorScaleBox.Bottom
                VerScaleBox.Left = HorScaleBox.Right
                ' The vertical scale and PictureBox3 share the lower half, less the horizontal
                ' scale's height.
                VerScaleBox.Height = CInt((r.Bottom - 16 - StatusBar1.Height) / 2 - HorScaleBox.Height)
                Panel21.Top = HorScaleBox.Top
                Panel21.Left = VerScaleBox.Left
                Panel21.Height = HorScaleBox.Height
                Panel21.Width = VerScaleBox.Width
                PictureBox3.Top = HorScaleBox.Bottom
                PictureBox3.Width = HorScaleBox.Width
                PictureBox3.Height = VerScaleBox.Height
            End If


        End If

        Me.Update()

    End Sub

    Private Sub TabControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.Click

    End Sub

    ''' <summary>
    ''' Zoom slider: in annular mode it redraws the annular bitmap at the new scale, and otherwise
    ''' it re-zooms the current plate. Both paths redraw the scales.
    ''' </summary>
    Private Sub TrackBar12_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar12.Scroll
        If CommonAtt.LoadFlag = True Then
            If CommonAtt.DrawAnnularPlate = True Then
                ' The slider value is ten times the scale. Example: 25 gives 2.5.
                CommonAtt.AnnularScale = CSng(TrackBar12.Value / 10)
                Dim annularDrawing As New DrawAnnulars
                ' A clone of the drawn bitmap is kept in CommonAttributes.PLATEBMP and shown in
                ' PictureBox3.
                CommonAttributes.PLATEBMP = DirectCast(annularDrawing.DrawAnnular(PictureBox3, CommonAtt.AnnularScale, CommonAtt.AnnularIndex, False, False).Clone, Bitmap)
                PictureBox3.Image = CommonAttributes.PLATEBMP
                annularDrawing.DrawHScale(HorScaleBox)
                annularDrawing.DrawVScale(VerScaleBox)
                annularDrawing = Nothing
                HorScaleBox.Update()
                VerScaleBox.Update()
            Else
                Dim a2DPlate As New a2DPlate
                a2DPlate.Zoom(False)
                a2DPlate = Nothing
                Dim plateDrawing As New DrawPlate
                plateDrawing.DrawHScale(HorScaleBox)
                plateDrawing.DrawVScale(VerScaleBox)
                plateDrawing = Nothing

                HorScaleBox.Update()
                VerScaleBox.Update()
            End If
        End If
    End Sub

    Private Sub Form1_RightToLeftChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.RightToLeftChanged

    End Sub

    ''' <summary>
    ''' Handles closing: it asks about saving a loaded tank, saves settings, removes temporary
    ''' files, restores the screen saver and ends the process.
    ''' </summary>
    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' A demo build ends at once, with no save prompt and no settings save.
        If DEMO Then
            End
        End If

        If CommonAtt.LoadFlag = True Then
            ' The button flags add up: OkCancel (1) plus AbortRetryIgnore (2) gives 3, which is
            ' YesNoCancel. That is why Yes, No and Cancel are tested. Critical (16) plus Question
            ' (32) gives 48, the Exclamation icon.
            Dim answer As Double = CInt(MsgBox("Do you wish to save the file", MsgBoxStyle.Critical + MsgBoxStyle.OkCancel + MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore, "Save Settings"))
            If answer = MsgBoxResult.Cancel Then
                ' Cancel keeps the form open and skips the settings save and cleanup.
                e.Cancel = True
                Exit Sub
            ElseIf answer = MsgBoxResult.Yes Then
                Dim Save As New Save
                Save.saveTNK()
                ' Clearing bRunning also releases a running 3D loop.
                bRunning = False
            ElseIf answer = MsgBoxResult.No Then
                bRunning = False
            End If
        End If
        SaveSettings()

        Dim RRT As New Real_Representation_tool
        Try
            ' Errors while removing the temporary directory are ignored so closing continues.
            RRT.Temp_dir_remove()
        Catch ex As Exception

        End Try
        Dim scnsave As New Screensaver
        ' The screen saver is re-enabled before End stops the process.
        scnsave.EnableScreenSaver(True)

        End

    End Sub

    Private Sub CheckBox5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox5.CheckedChanged

    End Sub

    Private Sub TrackBar9_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar9.Scroll

    End Sub

    Private Sub PictureBox4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox4.Click
    End Sub

    ''' <summary>
    ''' Releases the cursor confinement set on MouseDown and stops rotation tracking.
    ''' </summary>
    Private Sub PictureBox4_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox4.MouseUp
        Cursor.Clip = Nothing
        AllowRotate = False

        PrevMouse3DY = 0
        PrevMouse3DX = 0
    End Sub

    Private Sub PictureBox4_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox4.MouseMove

        If _3dView = True Then
            If AllowRotate = True Then

            End If
        End If
    End Sub

    Private Sub PictureBox4_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox4.MouseDown
        ' Confines the pointer to PictureBox4 in screen coordinates until MouseUp, and records the
        ' start point of the drag.
        Cursor.Clip = PictureBox4.RectangleToScreen(PictureBox4.ClientRectangle)


        AllowRotate = True

        PrevMouse3DY = e.Y
        PrevMouse3DX = e.X

    End Sub

    Private Sub Button24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button24.Click

    End Sub

    ''' <summary>
    ''' Toggles the tank datum display. Both branches re-zoom the plate so the change is redrawn.
    ''' </summary>
    Private Sub CheckBox6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox6.CheckedChanged
        Me.Cursor = Windows.Forms.Cursors.WaitCursor
        Try
            If CheckBox6.Checked = True Then


                CommonAtt.ShowTankDatum = True
                Dim a2DPlate As New a2DPlate
                a2DPlate.Zoom(True)
                a2DPlate = Nothing

            Else
                CommonAtt.ShowTankDatum = False
                Dim a2DPlate As New a2DPlate
                a2DPlate.Zoom(True)
                a2DPlate = Nothing

            End If

        Catch ex As Exception

        End Try
        Me.Cursor = Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Shows the highest loss on the current annular (CommonAtt.AnnularIndex) in Label164. Values
    ''' above 100 display as "100", and errors leave the label unchanged.
    ''' </summary>
    Public Function GetMaxDefect_Annular() As Integer
        Dim result As Integer
        Try


            Dim MaxLoss As PlateDefectInfo = MaxDefectOfAnnular(CommonAtt.AnnularIndex)

            If MaxLoss.MaxDefect <= 100 Then
                Label164.Text = CStr(MaxLoss.MaxDefect)
            Else
                Label164.Text = "100"
            End If
            Label164.Update()


        Catch ex As Exception

        End Try
        Return result
    End Function


    ''' <summary>
    ''' Same display for the current plate in Label134, with one-based CommonAtt.CurrRow and
    ''' CurrPlate passed zero-based.
    ''' </summary>
    Public Function GetMaxDefect() As Integer
        Dim result As Integer
        Try

            Dim MaxLoss As PlateDefectInfo = MaxDefectPerPlate(CommonAtt.CurrRow - 1, CommonAtt.CurrPlate - 1)

            If MaxLoss.MaxDefect <= 100 Then
                Label134.Text = CStr(MaxLoss.MaxDefect)
            Else
                Label134.Text = "100"
            End If
            Label134.Update()


        Catch ex As Exception

        End Try
        Return result
    End Function


    ''' <summary>
    ''' Returns MaxDefect and NumberOfDefects for a particular Annular
    ''' </summary>
    ''' <param name="AnnularIndex">Ring number -1</param>
    Public Function MaxDefectOfAnnular(ByVal AnnularIndex As Integer) As PlateDefectInfo

        ' Starts at 0, so with no defects, or only negative losses, the reported maximum is 0.
        Dim MaxDefect As Integer = 0
        Dim NumberOfTracks As Integer
        Dim NumberOfDefects As Integer
        Dim TrackCount As Integer
        Dim DefectCount As Integer
        Dim MinLossCount As Integer = 0
        ' Track defects come from Annular_tracks at AnnularIndex, and polygon defects come from
        ' Tank.Annular.r at the same index. Both feed one maximum and one count.
        Dim pdi As New PlateDefectInfo

        'tracks
        If AnnularIndex < TankData.Annular_tracks.Annular.Length AndAlso TankData.Annular_tracks.Annular(AnnularIndex).Annular_track IsNot Nothing Then

            Try
                ' Tracks or defect arrays that are Nothing count as zero entries and are skipped.
                NumberOfTracks = TankData.Annular_tracks.Annular(AnnularIndex).Annular_track.Length
            Catch
                NumberOfTracks = 0
            End Try

            For TrackCount = 0 To NumberOfTracks - 1
                Try
                    NumberOfDefects = TankData.Annular_tracks.Annular(AnnularIndex).Annular_track(TrackCount).DefectArr.Length
                Catch
                    NumberOfDefects = 0
                End Try

                For DefectCount = 0 To NumberOfDefects - 1

                    If MaxDefect < TankData.Annular_tracks.Annular(AnnularIndex).Annular_track(TrackCount).DefectArr(DefectCount).Loss Then
                        MaxDefect = TankData.Annular_tracks.Annular(AnnularIndex).Annular_track(TrackCount).DefectArr(DefectCount).Loss
                    End If

                    ' Counts losses within MinLossThreshold to MaxLossThreshold, where a maximum
                    ' of 100 means no upper limit. Example: losses 10, 45 and 120 with min 20 and
                    ' max 100 count 2, and with max 50 they count 1. The maximum is 120 either
                    ' way.
                    If TankData.Annular_tracks.Annular(AnnularIndex).Annular_track(TrackCount).DefectArr(DefectCount).Loss >= CommonAtt.MinLossThreshold Then
                        If CommonAtt.MaxLossThreshold = 100 Then
                            MinLossCount += 1
                        Else
                            If TankData.Annular_tracks.Annular(AnnularIndex).Annular_track(TrackCount).DefectArr(DefectCount).Loss <= CommonAtt.MaxLossThreshold Then

                                MinLossCount += 1
                            End If

                        End If

                    End If
                Next
            Next
        End If


        'poly
        Try
            ' Polygon defects are always read from the inner annular's r array. An index past its
            ' end throws, which is swallowed, leaving the track results.
            If TankData.Tank.Annular.r(AnnularIndex).Poly IsNot Nothing Then
                Dim dc As Integer = TankData.Tank.Annular.r(AnnularIndex).Poly.Length

                Dim ctr As Integer = 0
                If dc > 0 Then
                    For ctr = 0 To dc - 1
                        If MaxDefect < TankData.Tank.Annular.r(AnnularIndex).Poly(ctr).Loss Then
                            MaxDefect = TankData.Tank.Annular.r(AnnularIndex).Poly(ctr).Loss
                        End If
                        If TankData.Tank.Annular.r(AnnularIndex).Poly(ctr).Loss >= CommonAtt.MinLossThreshold Then
                            If CommonAtt.MaxLossThreshold = 100 Then
                                MinLossCount += 1
                            Else
                                If TankData.Tank.Annular.r(AnnularIndex).Poly(ctr).Loss <= CommonAtt.MaxLossThreshold Then
                                    MinLossCount += 1
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception

        End Try

        pdi.MaxDefect = MaxDefect
        ' NumberOfDefects holds only the in-threshold count, not the total number of defects.
        pdi.NumberOfDefects = MinLossCount

        Return pdi
    End Function


End Class
