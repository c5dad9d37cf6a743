' Event handlers and helpers for the tank floor-map views: plate and annular redraws, the
' loss-threshold sliders, plate-number conversion, the thumbnail zoom box, annular offset guides
' and the collapsible statistics panel. Most handlers first check CommonAtt.LoadFlag, so nothing
' is drawn before a tank is loaded. State is shared through CommonAtt, TankData and
' SinglePlateStruct rather than through parameters. A click on the thumbnail (PictureBox6)
' resolves the row and plate under the mouse into CommonAtt.cell and copies it to
' CurrRow/CurrPlate. It then fills labels, the status bar and the defect list before drawing the
' single plate and its scales.
Imports System.Drawing.Imaging
Imports System.Threading
Imports System.Drawing.Printing
Imports Newtonsoft.Json
Imports FloormapVS.Common
Imports MilaBex
Partial Public Class Form1
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Discontinuity picked in the defect list, drawn highlighted on the plate and annular views (-1
	''' = none).
	''' </summary>
	Public CurrentDefectID As Integer = -1

	Private Sub MenuItem10_Click(sender As Object, e As EventArgs)


	End Sub
	Private Sub Panel2_Paint(sender As Object, e As PaintEventArgs) Handles Panel2.Paint

		Exit Sub


	End Sub
	Private Sub CheckBox7_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox7.CheckedChanged

		'IL Tank Draw
		If CommonAtt.LoadFlag = True Then
			' The check state is stored in CommonAtt before DrawTank runs, so the redraw reads the
			' new setting; with no tank loaded nothing is stored or drawn.
			CommonAtt.DrawTankPlateReference = CheckBox7.CheckState
			Cursor = Cursors.WaitCursor
			DrawTank()
			Cursor = Cursors.Default
		Else
			Exit Sub
		End If


	End Sub
	Private Sub CheckBox8_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox8.CheckedChanged


		If CommonAtt.LoadFlag = True Then

			' Stored before the redraw for the same reason as the plate reference check box above.
			CommonAtt.AppruancesCheck = CheckBox8.CheckState
			Cursor = Cursors.WaitCursor
			DrawTank()
			Cursor = Cursors.Default
		Else
			Exit Sub
		End If

	End Sub
	Private Sub PictureBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDown

		'If left click pan

		Try

			' A left press starts a pan only when no drawing is running and no context menu is
			' shown. It records the start point in CommonAtt's previous scroll values and in
			' PrevMouseScrollPos, so a drag can be measured from it, and it zeroes the previous
			' percentages.
			If e.Button = Windows.Forms.MouseButtons.Left Then

				If DrawingInProgress = False Then
					If context_menu_displayed = False Then
						Pic1MouseDown = True

						' Confining the cursor to the picture box's screen rectangle keeps the
						' drag inside the view while panning.
						Cursor.Clip = PictureBox1.RectangleToScreen(PictureBox1.ClientRectangle)

						CommonAtt.PreviousVScrollBarValue = e.Y
						CommonAtt.PreviousHScrollBarValue = e.X


						PrevPercentageY = 0
						PrevPercentageX = 0


						PictureBox1.Cursor = Cursors.Hand
						PrevMouseScrollPos = e


					End If

				End If

			Else
				' Any other button clears the pan flag.
				Pic1MouseDown = False
			End If
		Catch ex As Exception


		End Try

	End Sub
	Private Sub GroupBox1_Enter(sender As Object, e As EventArgs) Handles GroupBox1.Enter


	End Sub
	Private Sub Panel23_Paint(sender As Object, e As PaintEventArgs)
	End Sub
	Private Sub TrackBar12_MouseUp(sender As Object, e As MouseEventArgs) Handles TrackBar12.MouseUp

		DrawPlateUpdate()

	End Sub
	''' <summary>
	''' Re-zooms the plate and redraws both scale boxes; Update makes the scale boxes paint at once
	''' rather than waiting for the message loop.
	''' </summary>
	Private Sub DrawPlateUpdate()

		If CommonAtt.LoadFlag Then
			Dim CPlateFunctions As New a2DPlate
			CPlateFunctions.Zoom(True)

			Dim CGrapicFunctions As New DrawPlate
			CGrapicFunctions.DrawHScale(HorScaleBox)
			CGrapicFunctions.DrawVScale(VerScaleBox)
			HorScaleBox.Update()
			VerScaleBox.Update()

		End If

	End Sub
	Private Sub TrackBar8_Scroll(sender As Object, e As EventArgs) Handles TrackBar8.Scroll

		MinScroll(TrackBar8.Value)

	End Sub
	Private Sub TrackBar7_Scroll(sender As Object, e As EventArgs) Handles TrackBar7.Scroll


		MaxScroll(TrackBar7.Value)
	End Sub
	''' <summary>
	''' Sets the minimum loss threshold from any of its sliders. The value is capped at the maximum
	''' slider (TrackBar3), so dragging min to 70 while max sits at 60 stores 60. The three min
	''' sliders, CommonAtt, the export options and the three labels then all get that same number.
	''' </summary>
	Public Sub MinScroll(ByVal Value As Integer)

		If CommonAtt.LoadFlag = True Then

			If Value >= TrackBar3.Value Then
				Value = TrackBar3.Value
			End If

			TrackBar2.Value = Value
			TrackBar8.Value = Value
			TrackBar15.Value = Value 'annular

			CommonAtt.MinLossThreshold = TrackBar2.Value 'value is an integer so fill gaps

			CommonAtt.ExportOptions.MinThreshold = CommonAtt.MinLossThreshold 'for RTF report

			Dim ScrollText = "Minimum Threshold Value: " & TrackBar2.Value & " %"

			Label18.Text = ScrollText 'single tank view
			Label44.Text = ScrollText 'print plate view
			Label80.Text = ScrollText 'annular

		Else
			' Without a loaded tank the slider is simply set to 20 and nothing else changes.
			TrackBar2.Value = 20
		End If

	End Sub
	''' <summary>
	''' Mirror of MinScroll: the value is raised to at least the minimum slider (TrackBar2). For
	''' example, max 10 with min 20 becomes 20. It is then copied to TrackBar3, TrackBar7 and
	''' TrackBar5, CommonAtt, the export options and the three labels.
	''' </summary>
	Public Sub MaxScroll(ByVal Value As Integer)

		If CommonAtt.LoadFlag = True Then

			If Value <= TrackBar2.Value Then
				Value = TrackBar2.Value
			End If

			TrackBar3.Value = Value
			TrackBar7.Value = Value
			TrackBar5.Value = Value

			CommonAtt.MaxLossThreshold = TrackBar3.Value 'value is an integer so fill gaps

			CommonAtt.ExportOptions.MaxThreshold = CommonAtt.MaxLossThreshold
			Dim scroll_text = "Maximum Threshold Value: " & TrackBar3.Value & " %"
			Label19.Text = scroll_text 'single tank view
			Label43.Text = scroll_text ' print view

			Label81.Text = scroll_text 'annular

		Else
			' Without a loaded tank the maximum slider is set to 100.
			TrackBar3.Value = 100
		End If


	End Sub

	Private Sub Label19_Click(sender As Object, e As EventArgs) Handles Label19.Click

	End Sub

	''' <summary>
	''' Button39 is enabled even when no tank is loaded; the zoom redraw runs only once LoadFlag is
	''' set.
	''' </summary>
	Public Sub DrawPlate()

		Button39.Enabled = True

		If CommonAtt.LoadFlag Then
			Dim CPlateFunctions As New a2DPlate
			CPlateFunctions.Zoom(True)
		End If


	End Sub
	''' <summary>
	''' The Scroll handler only updates the thresholds; the redraw and the defect list rebuild
	''' happen here, on release. The list is rebuilt only if its panel is visible.
	''' </summary>
	Private Sub TrackBar8_MouseUp(sender As Object, e As MouseEventArgs) Handles TrackBar8.MouseUp

		DrawPlate_or_Annular()
		If Panel_DefectList.Visible = True Then
			ShowList(True)
		End If

	End Sub
	Private Sub TrackBar7_MouseUp(sender As Object, e As MouseEventArgs) Handles TrackBar7.MouseUp

		DrawPlate_or_Annular()
		If Panel_DefectList.Visible = True Then
			Cursor.Current = Cursors.WaitCursor
			ShowList(True)
			Cursor.Current = Cursors.Default
		End If

	End Sub
	''' <summary>
	''' Redraws whichever view is active, annular or plate. A Nothing or empty row array, or an
	''' exception while reading its length, exits without drawing.
	''' </summary>
	Public Sub DrawPlate_or_Annular()

		If TankData.Tank.Row IsNot Nothing Then
			Try
				If TankData.Tank.Row.Length <= 0 Then
					Exit Sub
				End If

			Catch ex As Exception
				Exit Sub
			End Try

			' Clearing the selection means the redraw shows no highlighted defect.
			CurrentDefectID = -1
			If CommonAtt.DrawAnnularPlate = True Then
				DrawAnnularPlate()
			Else
				DrawRefreshPlate()
			End If
		End If

	End Sub

	Private Sub PictureBox5_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox5.MouseDown

		X = e.X
		Y = e.Y
		' Status panel 1 shows CommonAtt.PlateMouseX/Y, not the X and Y just stored from the
		' click.
		StatusBar1.Panels(1).Text = CommonAtt.PlateMouseX & "  " & CommonAtt.PlateMouseY

	End Sub
	Private Sub PictureBox6_Click(sender As Object, e As EventArgs) Handles PictureBox6.Click


	End Sub
	''' <summary>
	''' Converts a 1-based sequential plate number to a 1-based (row, plate) point by counting
	''' plates row by row, using the GraphicsData plate arrays for the inner count. With
	''' RowPlateRasterText on, odd-indexed rows count in reverse: in a 5-plate row, index 0 maps to
	''' plate 5. A number that is never reached returns (0, 0).
	''' </summary>
	Public Function PlateToRowPlate(ByVal PlateNumber As Integer) As System.Drawing.Point

		Dim PlateCount As Integer = 0
		Dim RowLen As Integer
		Dim PlateTotal As Integer = 0
		Dim Row As Integer
		Dim Plate As Integer

		For Row = 0 To (TankData.Tank.Row.Length - 1)

			RowLen = TankData.Tank.Row(Row).Plates.Length

			If (Row Mod 2) Then
				PlateTotal += RowLen - Plate
			End If

			PlateTotal = PlateCount


			For Plate = 0 To (GraphicsData.DrawData.Row(Row).PlateArr.Length - 1)
				PlateCount += 1

				If PlateCount = PlateNumber Then

					If Not TankData.Tank.RowPlateRasterText Then
						Return New System.Drawing.Point(Row + 1, Plate + 1) '--> Staring at 1

					End If
					If (Row Mod 2) = 0 Then
						Return New System.Drawing.Point(Row + 1, Plate + 1) '--> Staring at 1
					Else
						Return New System.Drawing.Point(Row + 1, RowLen - Plate) '--> Staring at 1

					End If
				End If

			Next

		Next

		Return New System.Drawing.Point(0, 0)

	End Function
	''' <summary>
	''' Counts the plates across all rows; for example, rows of 4, 6 and 5 plates give 15, and an
	''' empty row array gives 0.
	''' </summary>
	Public Function TotalNumberOfPlates() As Integer

		Dim Row As Integer
		Dim Plate As Integer
		Dim Total As Integer = 0

		For Row = 0 To (TankData.Tank.Row.Length - 1)

			For Plate = 0 To (TankData.Tank.Row(Row).Plates.Length - 1)
				Total += 1
			Next

		Next

		Return Total

	End Function

	''' <summary>
	''' Same walk as PlateToRowPlate, but over the TankData plates, and it returns 0-based indexes
	''' through ByRef. Number 7 with rows of 4 and 6 plates yields Row 1, Plate 2 and True. A number
	''' outside 1..total leaves Row and Plate unchanged and returns False.
	''' </summary>
	Public Function PlateToNumberToRowPlate(ByVal PlateNumber As Integer, ByRef Row As Integer, ByRef Plate As Integer) As Boolean

		Dim PlateIndex As Integer
		Dim RowIndex As Integer
		Dim PlateTotal As Integer = 0

		For RowIndex = 0 To (TankData.Tank.Row.Length - 1)

			For PlateIndex = 0 To (TankData.Tank.Row(RowIndex).Plates.Length - 1)
				PlateTotal += 1
				If PlateNumber = PlateTotal Then
					Row = RowIndex
					Plate = PlateIndex
					Return True
				End If
			Next

		Next

		Return False

	End Function
	''' <summary>
	''' Resolves the zoom-box mouse position into CommonAtt.cell through SearchRowPlateZoomBox, then
	''' copies it into CurrRow/CurrPlate, which PictureBox6_MouseUp reads straight after calling
	''' this.
	''' </summary>
	Private Sub ZoomBoxMouseMovePosition()

		Dim CToRowPlate As New SearchRowPlate
		CToRowPlate.SearchRowPlateZoomBox(CommonAtt.ZoomBoxMouse)

		Dim temp As New Common

		CommonAtt.CurrRow = CommonAtt.cell.Row
		CommonAtt.CurrPlate = CommonAtt.cell.Plate

		' The label shows either a row/plate pair or the single sequential number from
		' RowPlateNumberingClass.
		If TankData.Tank.RowPlateNumbering Then

			Label47.Text = "Row:" & CommonAtt.cell.Row & "    Plate:" & CommonAtt.cell.Plate


		Else

			Label47.Text = "Plate:" & RowPlateNumberingClass.RowPlateToNumber(CommonAtt.CurrRow, CommonAtt.CurrPlate)

		End If


	End Sub
	''' <summary>
	''' Hover-only variant: it labels the cell under the mouse but leaves CurrRow/CurrPlate alone,
	''' so moving the mouse does not change the selected plate.
	''' </summary>
	Private Sub ZoomBoxMouseMoveThread()

		Dim CToRowPlate As New SearchRowPlate
		CToRowPlate.SearchRowPlateZoomBox(CommonAtt.ZoomBoxMouse)

		Dim temp As New Common

		If TankData.Tank.RowPlateNumbering Then

			Label47.Text = "Row:" & CommonAtt.cell.Row & "    Plate:" & CommonAtt.cell.Plate


		Else

			Label47.Text = "Plate:" & RowPlateNumberingClass.RowPlateToNumber(CommonAtt.cell.Row, CommonAtt.cell.Plate)

		End If

		' With custom plate text, the hover label is blanked after being set above.
		If TankData.Tank.RowPlateCUSTOMText Then
			Label47.Text = ""
		End If


	End Sub

	Private Sub PictureBox6_EnabledChanged(sender As Object, e As EventArgs) Handles PictureBox6.EnabledChanged

	End Sub
	Private Sub PictureBox6_MarginChanged(sender As Object, e As EventArgs) Handles PictureBox6.MarginChanged

	End Sub
	Private Sub PictureBox6_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox6.MouseMove


		' Must be set before the thread starts, because ZoomBoxMouseMoveThread reads the position
		' from here.
		CommonAtt.ZoomBoxMouse = e

		' The new thread at once marshals back with Invoke, so the lookup and label update run on
		' the UI thread while the helper thread waits for it to finish.
		Dim ZoomBoxThread As New Thread(Sub() Invoke(New MethodInvoker(AddressOf ZoomBoxMouseMoveThread)))
		ZoomBoxThread.Start()

		'Concurrent drawing issue
		If e.Button = Windows.Forms.MouseButtons.Left Then
			' Dragging with the left button redraws the thumbnail control on every move.
			Dim CDrawPlate As New DrawPlate
			CDrawPlate.SmallTankDrawControl(PictureBox6)
		End If


	End Sub
	''' <summary>
	''' Writes the plate label to status panel 2 in one of three styles: custom IDs (also used while
	''' the Edit Data tab's layout mode customises text), row/plate pairs, or a sequential number.
	''' Row and Plate are 1-based, so the custom branch indexes Row - 1 and Plate - 1, and row 0
	''' means no plate.
	''' </summary>
	Public Sub SetRowPlateTextStatusBar(ByVal Row As Integer, ByVal Plate As Integer)

		'Display col num of ploate then row number

		If TankData.Tank.RowPlateCUSTOMText Or (Forms.FormParent.TabControl1.SelectedTab.Text = "Edit Data" And Forms.FormParent.TankLayoutButton = True And CommonAtt.CustomisePlateText = True) Then
			If Row = 0 Then
				StatusBar1.Panels(2).Text = "Plate: N/A"
			Else
				StatusBar1.Panels(2).Text = "Plate ID: " & TankData.Tank.Row(Row - 1).Plates(Plate - 1).CustomNumbering & "     (Row: " & Row & "    " & "Plate: " & Plate & ")"

			End If
		ElseIf TankData.Tank.RowPlateNumbering Then

			' This branch and the numbered one below test CommonAtt.cell.Row, not the Row
			' argument, for the N/A case.
			If CommonAtt.cell.Row = 0 Then
				StatusBar1.Panels(2).Text = "Row: N/A" & "    Plate: N/A"
			Else
				StatusBar1.Panels(2).Text = "Row: " & Row & "    Plate: " & Plate

			End If

		Else

			If CommonAtt.cell.Row = 0 Then
				StatusBar1.Panels(2).Text = "Plate: N/A"
			Else
				StatusBar1.Panels(2).Text = "Plate:" & RowPlateNumberingClass.RowPlateToNumber(Row, Plate)

			End If

		End If


	End Sub
	Private Sub PictureBox6_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox6.MouseUp

		' Picks a plate from the thumbnail. The scroll history is cleared and the clicked cell
		' resolved. If it is a plate (row or plate non-zero), the single-plate panel is shown, the
		' labels set per numbering mode, the thumbnail redrawn, the operator filled and the defect
		' list refreshed, and then the plate and scales are drawn. An exception ends the handler
		' at whatever step it reached.
		Try
			CommonAtt.DrawAnnularPlate = False
			SinglePlateStruct.PlateCoor.PreviousVScrollBarValue = 0
			SinglePlateStruct.PlateCoor.PreviousHScrollBarValue = 0

			'Find controller plate should be consider as a tank function and therefore in base class

			ZoomBoxMouseMovePosition()

			If (CommonAtt.CurrRow <> 0 Or CommonAtt.CurrPlate <> 0) Then

				Button39.Enabled = True
				CommonAtt.DrawAnnularPlate = False
				GetMaxDefect()

				RadioButton6.Enabled = True 'differences
				Panel39.Visible = True 'single plate
				Panel40.Visible = False 'anular

				CurrentPlate = CommonAtt.CurrPlate
				CurrentRow = CommonAtt.CurrRow

				CommonAtt.DrawAnnularPlate = False
				' Each newly picked plate opens at the default zoom.
				TrackBar12.Value = PlateZoomDefault
				CommonAtt.ShowTankDatum = CheckBox6.CheckState

				If TankData.Tank.RowPlateNumbering Then
					Label31.Visible = True
					Label34.Text = CommonAtt.CurrRow.ToString
					Label35.Text = CommonAtt.CurrPlate.ToString


				End If

				If TankData.Tank.RowPlateRasterText Then
					Label31.Visible = False
					Label34.Text = ""
					Label35.Text = RowPlateNumberingClass.RowPlateToNumber(CommonAtt.CurrRow, CommonAtt.CurrPlate)

				End If

				If TankData.Tank.RowPlateCUSTOMText Then
					Label31.Visible = False
					Label34.Text = ""
					' Custom mode overwrites what the earlier branches put in the labels, and also
					' writes the ID straight to the status bar before SetRowPlateTextStatusBar
					' sets it again.
					Label35.Text = TankData.Tank.Row(CommonAtt.CurrRow - 1).Plates(CommonAtt.CurrPlate - 1).CustomNumbering
					StatusBar1.Panels(2).Text = Label35.Text


				End If

				SetRowPlateTextStatusBar(CommonAtt.CurrRow, CommonAtt.CurrPlate)

				CommonAtt.PlateMouseX = 0
				CommonAtt.PlateMouseY = 0
				' SinglePlateStruct gets the selection with zeroed scroll values, so the
				' single-plate drawing starts unscrolled at the picked plate.
				SinglePlateStruct.PlateCoor.Plate = CurrentPlate
				SinglePlateStruct.PlateCoor.Row = CurrentRow
				SinglePlateStruct.PlateCoor.VertScroll = 0
				SinglePlateStruct.PlateCoor.HorScroll = 0
				SinglePlateStruct.PlateCoor.PreviousVScrollBarValue = 0
				SinglePlateStruct.PlateCoor.PreviousHScrollBarValue = 0

				Dim CDrawPlate As New DrawPlate
				CDrawPlate.SmallTankDrawControl(PictureBox6)

				Try
					' The first word goes to one label pair and the last word to the other; a
					' one-word entry fills both. A missing plate or Operator lands in the Catch,
					' which blanks all four labels.
					OperatorEquipment = TankData.Tank.Row(CurrentRow - 1).Plates(CurrentPlate - 1).Operator.Split({" "c}) 'So it can handle names with a suffix
					Label161.Text = OperatorEquipment(0)
					Label162.Text = OperatorEquipment(OperatorEquipment.Length - 1)

					Label171.Text = Label161.Text
					Label170.Text = Label162.Text

				Catch ex As Exception
					Label161.Text = ""
					Label162.Text = ""

					Label171.Text = Label161.Text
					Label170.Text = Label162.Text

				End Try

				' The patch width/height controls start disabled for every newly picked plate.
				DisablePatchPlateWidthHeight()

				If Panel_DefectList.Visible = True Then
					Cursor.Current = Cursors.WaitCursor
					ShowList(True)
					Cursor.Current = Cursors.Default
				Else
					ShowList(False)
				End If

				' Drawn last, after the list, at the zoom held in TrackBar12.
				CDrawPlate.DrawSinglePlate(CurrentRow, CurrentPlate, PictureBox3, TrackBar12.Value, True)

				''Expand to fill the control
				CDrawPlate.DrawHScale(HorScaleBox)
				CDrawPlate.DrawVScale(VerScaleBox)
				HorScaleBox.Update()
				VerScaleBox.Update()

			End If


		Catch ex As Exception

		End Try
	End Sub
	''' <summary>
	''' Disabling also clears Label141, which EnablePatchPlateWidthHeight does not refill.
	''' </summary>
	Public Sub DisablePatchPlateWidthHeight()

		Panel52.Enabled = False
		Label141.Text = ""
		Label46.Enabled = False 'Label text
		TrackBar21.Enabled = False 'TrackBar4

		Label147.Enabled = False 'Text

	End Sub
	Public Sub EnablePatchPlateWidthHeight()

		Panel52.Enabled = True
		Label46.Enabled = True 'Label text
		TrackBar21.Enabled = True 'TrackBar4
		Label147.Enabled = True 'Text

	End Sub

	Private Sub MenuItem10_Click_1(sender As Object, e As EventArgs) Handles MenuItem10.Click

		' Opens the full-screen view through FullScreenForm.Run, with the wait cursor set first.
		Dim CFullScreen As New FullScreenForm

		Cursor = Cursors.WaitCursor
		CFullScreen.Run()

	End Sub

	Private Sub PictureBox1_MouseWheel(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseWheel

	End Sub

	Private Sub Form1_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel

	End Sub

	''' <summary>
	''' Returns the tank view to its start state. Offsets and scroll history are zeroed, the zoom
	''' goes back to PlateZoomDefault (ZoomFactor is the slider value / 10, so 10 gives 1.0), the
	''' scroll ranges become -250..250, and both remembered zoom rectangles are emptied. The control
	''' is refilled before the thumbnail and tank are drawn, so the drawing sees the reset state.
	''' </summary>
	Public Sub ResetTankView()

		'Resets the TankControl back to its original state

		'costly to redraw the control continually

		Cursor = Cursors.WaitCursor
		CommonAtt.ScrollOffsetX = 0
		CommonAtt.ScrollOffsetY = 0
		TrackBar1.Value = PlateZoomDefault
		CommonAtt.ZoomFactor = TrackBar1.Value / 10


		CommonAtt.PreviousHScrollBarValue = 0
		CommonAtt.PreviousVScrollBarValue = 0

		CommonAtt.HScroll.Percentage = 0
		CommonAtt.VScroll.Percentage = 0
		CommonAtt.HScroll.Maximum = 250
		CommonAtt.HScroll.Minimum = -250

		CommonAtt.VScroll.Maximum = 250
		CommonAtt.VScroll.Minimum = -250

		PrevZoomRect.X = 0
		PrevZoomRect.Y = 0
		PrevZoomRect.Width = 0
		PrevZoomRect.Height = 0

		PrevPosZoomRect.X = 0
		PrevPosZoomRect.Y = 0
		PrevPosZoomRect.Width = 0
		PrevPosZoomRect.Height = 0
		Dim FC As New FillGraphicData
		FC.FillControl(PictureBox1, True, False, False)

		DrawThumbnail()
		DrawTank()
		Cursor = Cursors.Default

	End Sub

	Private Sub Button26_Click(sender As Object, e As EventArgs) Handles Button26.Click

		' Clears the temporary tank scroll offsets, then resets both position and zoom.
		CommonAtt.ScrollOffsetX_Tank_temp = 0
		CommonAtt.ScrollOffsetY_Tank_temp = 0
		ResetTankDraw(True)
	End Sub

	''' <summary>
	''' With ResetPosition False, only the zoom label, ZoomScroll(False) and DrawZoomingMouseUp run,
	''' so the current pan is kept.
	''' </summary>
	Public Sub ResetTankDraw(ByVal ResetPosition As Boolean)

		If ResetPosition = True Then
			ResetTankView()
		End If

		Label22.Text = "Zoom Factor: " & TrackBar1.Value / 10
		ZoomScroll(False)

		DrawZoomingMouseUp()
	End Sub

	Private Sub Form1_Move(sender As Object, e As EventArgs) Handles Me.Move

	End Sub

	Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

		If CommonAtt.LoadFlag Then
			' The logo is stretched from Button1.Top on a label click and squashed by HideLogo, in
			' both cases only once a tank is loaded.
			Dim Screen As New Logo
			Screen.LogoStretch(Button1.Top)

		End If

	End Sub
	Public Sub HideLogo()

		If CommonAtt.LoadFlag Then
			Dim Screen As New Logo
			Screen.LogoSquash()

		End If
	End Sub


	Private Sub PictureBox7_Click(sender As Object, e As EventArgs) Handles PictureBox7.Click

		HideLogo()

	End Sub

	Private Sub TrackBar13_Scroll(sender As Object, e As EventArgs) Handles TrackBar13.Scroll

		' While dragging, only the text box is updated, formatted through Measure_Display;
		' CommonAtt is not changed here.
		TextBox4.Text = Measure_Display(TrackBar13.Value)

	End Sub

	''' <summary>
	''' Applies TrackBar13 as the annular Y offset and previews it. After DrawControlAnnularMove
	''' redraws, two dashed red lines mark the centre line and the offset line, and a double arrow
	''' at one tenth of the width joins them. The Y offset is added in raw units, while the X
	''' version multiplies by CommonAtt.Scale.
	''' </summary>
	Private Sub ModifyYAnnularOffset()

		If Not CommonAtt.LoadFlag Then Exit Sub

		Try


			Dim OffsetCalculate As New DrawGraphicData
			Dim PicGraphics As Graphics = PictureBox1.CreateGraphics()
			CommonAtt.YAnnularOffset = TrackBar13.Value
			CommonAtt.AnnYOffsetTrackBarVal = TrackBar13.Value
			TextBox4.Text = Math.Round(TrackBar13.Value, 1)
			TextBox4.Update()
			' DoEvents lets the text box paint before the slower annular redraw.
			Application.DoEvents()

			OffsetCalculate.DrawControlAnnularMove(PicGraphics, PictureBox1)
			Dim RedPen As Pen = New Pen(Color.Red, 1)
			RedPen.DashStyle = Drawing2D.DashStyle.Dash

			'horizontal
			Dim RgnCoor As New RegionCoordinates

			PicGraphics.DrawLine(RedPen, 0, CSng(RgnCoor.Coor.CentreY + CommonAtt.ScrollOffsetY), PictureBox1.Width, CSng(RgnCoor.Coor.CentreY + CommonAtt.ScrollOffsetY))
			PicGraphics.DrawLine(RedPen, 0, CSng(RgnCoor.Coor.CentreY + CommonAtt.ScrollOffsetY + CommonAtt.YAnnularOffset), PictureBox1.Width, CSng(RgnCoor.Coor.CentreY + CommonAtt.ScrollOffsetY + CommonAtt.YAnnularOffset))

			RedPen.StartCap = Drawing2D.LineCap.ArrowAnchor
			RedPen.EndCap = Drawing2D.LineCap.ArrowAnchor

			PicGraphics.DrawLine(RedPen, CSng(PictureBox1.Width / 10), CSng(RgnCoor.Coor.CentreY + CommonAtt.ScrollOffsetY + CommonAtt.YAnnularOffset), CSng(PictureBox1.Width / 10), CSng(RgnCoor.Coor.CentreY + CommonAtt.ScrollOffsetY))

		Catch ex As Exception

		End Try
	End Sub
	Private Sub ModifyXAnnularOffset()

		If Not CommonAtt.LoadFlag Then Exit Sub

		Try
			Dim OffsetCalculate As New DrawGraphicData
			Dim PicGraphics As Graphics = PictureBox1.CreateGraphics()
			CommonAtt.XAnnularOffset = TrackBar14.Value
			CommonAtt.AnnXOffsetTrackBarVal = TrackBar14.Value

			TextBox5.Text = Math.Round(TrackBar14.Value, 1)
			TextBox5.Update()
			Application.DoEvents()


			OffsetCalculate.DrawControlAnnularMove(PicGraphics, PictureBox1)
			Dim RedPen As Pen = New Pen(Color.Red, 1)
			RedPen.DashStyle = Drawing2D.DashStyle.Dash

			'Horizontal/Vertical border

			'vertical

			Dim RgnCoor As New RegionCoordinates

			PicGraphics.DrawLine(RedPen, CSng(RgnCoor.Coor.CentreX - PictureBox1.Left + CommonAtt.ScrollOffsetX), 0, CSng(RgnCoor.Coor.CentreX - PictureBox1.Left + CommonAtt.ScrollOffsetX), PictureBox1.Height)
			PicGraphics.DrawLine(RedPen, CSng(RgnCoor.Coor.CentreX - PictureBox1.Left + CommonAtt.ScrollOffsetX + CommonAtt.XAnnularOffset * CommonAtt.Scale), 0, CSng(RgnCoor.Coor.CentreX - PictureBox1.Left + CommonAtt.ScrollOffsetX + CommonAtt.XAnnularOffset * CommonAtt.Scale), PictureBox1.Height)

			RedPen.StartCap = Drawing2D.LineCap.ArrowAnchor
			RedPen.EndCap = Drawing2D.LineCap.ArrowAnchor
			' The double arrow joining the two lines sits at one twentieth of the height.
			PicGraphics.DrawLine(RedPen, CSng(RgnCoor.Coor.CentreX - PictureBox1.Left + CommonAtt.ScrollOffsetX), CSng(PictureBox1.Height / 20), CSng(RgnCoor.Coor.CentreX - PictureBox1.Left + CommonAtt.ScrollOffsetX + CommonAtt.XAnnularOffset * CommonAtt.Scale), CSng(PictureBox1.Height / 20))

			PicGraphics.Dispose()

		Catch ex As Exception

		End Try

	End Sub

	Private Sub TrackBar14_Scroll(sender As Object, e As EventArgs) Handles TrackBar14.Scroll

		TextBox5.Text = Measure_Display(TrackBar14.Value)

	End Sub

	Private Sub GroupBox4_Enter(sender As Object, e As EventArgs) Handles GroupBox4.Enter

	End Sub

	Private Sub AnnularDisable()


	End Sub
	Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged

	End Sub

	Private Sub Panel24_Paint(sender As Object, e As PaintEventArgs) Handles Panel24.Paint

	End Sub


	''' <summary>
	''' Tank statistics mode: both selector panels are disabled and whole-tank statistics are drawn
	''' into PictureBox8. CheckedChanged also fires when the button is cleared, so drawing happens
	''' only for the checked state.
	''' </summary>
	Private Sub RadioButton7_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton7.CheckedChanged
		If CommonAtt.LoadFlag Then


			Panel27.Enabled = False
			Panel27.Update()
			Panel51.Enabled = False
			Panel51.Update()

			If RadioButton7.Checked Then

				Dim CStats As New Statistics
				Dim zoom_state = CheckBox9.Checked
				CStats.ShowTank(PictureBox8)

			End If

		End If

	End Sub

	Private Sub RadioButton8_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton8.CheckedChanged

		' ComboFillInProgress stays True for the whole handler, including the combo refills, and
		' is set back at the end.
		ComboFillInProgress = True
		If CommonAtt.LoadFlag Then

			Panel27.Enabled = True
			Panel27.Update()
			Panel51.Enabled = False
			Panel51.Update()

			'add the items from the collection.
			If RadioButton8.Checked Then

				Try
					'Clear so not filled twice
					ComboBox1.Items.Clear()
				Catch ex As Exception

				End Try

				Dim CStats As New Statistics
				' Row/plate numbering fills the row combo; otherwise Panel53 is shown and the
				' plate-number combo is filled.
				If TankData.Tank.RowPlateNumbering Then
					Panel53.Visible = False
					CStats.STATSFillRowCombo()
				Else
					Panel53.Visible = True
					CStats.STATSFillPlateNumberCombo()
				End If

				Dim RowToShow As Integer
				Dim PlateToShow As Integer

				Try
					' Convert.ToInt32 throws on empty or non-numeric text, in which case both
					' indexes fall back to 0 and the first plate of the first row is shown.
					RowToShow = Convert.ToInt32(ComboBox1.SelectedText) - 1
					PlateToShow = Convert.ToInt32(ComboBox2.SelectedText) - 1
				Catch ex As Exception
					RowToShow = 0
					PlateToShow = 0
				End Try

				Dim zoom_state = CheckBox9.Checked

				CStats.ShowPlate(PictureBox8, RowToShow, PlateToShow)

			End If

		End If

		ComboFillInProgress = False

	End Sub

	''' <summary>
	''' Collapses the statistics group by stepping TempGB's height down in steps of 15, from the
	''' measured content height (lowest control plus ExtraScroll) to 0; for example, 90 steps
	''' through 90, 75, ... 0. Each step is repainted, which gives the animation. Only GroupBoxID 24
	''' is measured; any other ID leaves the height at 0, so the loop runs once.
	''' </summary>
	Private Sub CompressThreadStats()

		Dim x As Integer
		Dim StepSize As Integer = -15
		GroupBox24.Top = Button27.Bottom - 8 'So doesn't go off screen on small resolutions
		Dim GB24Height As Integer = 0

		Select Case GroupBoxID
			Case 24
				GB24Height = GetLowestControlPoint(GroupBox24) + ExtraScroll
			Case Else
		End Select

		For x = GB24Height To 0 Step StepSize

			TempGB.Height = x


			GroupBox24.Top = Button27.Bottom - 8

			TempGB.Update()

		Next

		Select Case GroupBoxID
			Case 24
				GB24Expanded = False
			Case Else
		End Select


		' Clearing the flag last means ScrollInProgress stays set until the animation and the
		' state update are both done.
		ScrollInProgress = False

	End Sub

	''' <summary>
	''' Reverse of the collapse: the height steps up from 0 in steps of 15, each frame is painted
	''' with Refresh, and GB24Expanded is set True for ID 24.
	''' </summary>
	Private Sub ExpandThreadStats()


		'Extend so max to lower end

		GroupBox24.Top = Button27.Bottom - 8

		Dim x As Integer
		Dim StepSize As Integer = 15
		Dim GB24Height As Integer = 0

		Select Case GroupBoxID
			Case 24
				GB24Height = GetLowestControlPoint(GroupBox24) + ExtraScroll
			Case Else

		End Select

		For x = 0 To GB24Height Step StepSize

			TempGB.Height = x

			GroupBox24.Top = Button27.Bottom - 8
			TempGB.Refresh()

		Next
		Select Case GroupBoxID
			Case 24
				GB24Expanded = True
			Case Else
		End Select

		ScrollInProgress = False

	End Sub

	Private Sub Button27_Click(sender As Object, e As EventArgs) Handles Button27.Click

		' ScrollStats receives the current expanded flag, and its return value becomes the new
		' one.
		GB24Expanded = ScrollStats(Button27, GroupBox24, 24, GB24Expanded)


	End Sub

	Private Sub PictureBox8_Click(sender As Object, e As EventArgs) Handles PictureBox8.Click

		Exit Sub

	End Sub

	Private Sub PictureBox8_DoubleClick(sender As Object, e As EventArgs) Handles PictureBox8.DoubleClick

	End Sub

End Class
