' Lays out and moves the on-screen geometry of a tank floor map. Plate rectangles in
' GraphicsData.DrawData are built row by row from TankData.Tank, then scaled, centred on the
' control and shifted by the current scroll offsets. FillControl does the full layout, with tracks
' and defects optional; FillControlZoomBox lays out plates only, unscrolled and vertically
' centred. Both fill the row FindCentreRow returns first, then the rows above it working outward,
' then the rows below. HorMovement and VertMovement turn scrollbar or mouse positions into a pixel
' delta, add it to the shared CommonAtt offsets and pass it to ScrollHor or ScrollVert, which move
' the rectangles already built.
Partial Public Class FillGraphicData
	Inherits GraphicsData
	Private CanvasWidth, CanvasHeight As Double
	Private CanvasLeft As Double
	Private CanvasRight As Double
	Private CanvasTop As Double
	Private CanvasBottom As Double
	Public Shared CanvasXCentre As Double
	Public Shared CanvasYCentre As Double
	''' <summary>
	''' FillControlZoomBox sets this to True once the row structure has been sized.
	''' </summary>
	Private IsCanvasInit As Boolean
	Private XScale As Double
	Private CentreX As Double
	Private LeftRegionOffset As Double
	Public Shared CentreRow As Integer

	''' <summary>
	''' Fills region coordinate coordinates x, y for plates, tracks, and so on.
	''' </summary>
	Public Sub FillControl(ctrl As Control, ResetScroll As Boolean, LayoutOnly As Boolean, OverrideZoom As Boolean)
		' With no rows there is nothing to lay out, so DrawData and CommonAtt are left as they
		' were.
		If TankData.Tank.Row Is Nothing Then Exit Sub
		Dim Coor As New RegionCoordinates

		Dim maxRowLength As Double
		Dim rowIndex As Integer
		Dim maxRowIndex As Integer
		' These values are replaced after the optional reset below, so the offsets restored at the
		' end are the ones the layout was built with.
		Dim OldScrollX As Double = CommonAtt.ScrollOffsetX
		Dim OldScrollY As Double = CommonAtt.ScrollOffsetY

		' A reset also clears the accumulated layout movement in both axes.
		If ResetScroll Then
			CommonAtt.LayoutXMovment = 0
			CommonAtt.LayoutYMovment = 0
		End If

		CommonAtt.DefectsInFillGraphicsData = CommonAtt.DefectCheck
		maxRowLength = 0

		'Inititalize parameters that match bitmap dimensions.
		Initialize(ctrl)

		'Find centre row (row with the longest width).
		maxRowIndex = FindCentreRow()
		CommonAtt.CentreRow = maxRowIndex
		' If the row structure cannot be sized, the method returns before any scale or coordinate
		' work.
		Try
			DimensionalizeRowStruct()
		Catch
			Exit Sub
		End Try
		' Stores each row's length and remembers the longest row's index in MaxPlatesInLongestRow.
		' The comparison is strict, so a tie keeps the first row: lengths 10, 30, 30 give index 1.
		For rowIndex = 0 To TankData.Tank.Row.Length - 1
			Dim RowLength = TotalRowLength(rowIndex)
			DrawData.Row(rowIndex).RowLength = RowLength
			If RowLength > maxRowLength Then
				maxRowLength = RowLength
				CommonAtt.MaxPlatesInLongestRow = rowIndex
			End If
		Next
		' A zero inner diameter counts as unset and is replaced, in the tank data itself, by the
		' longest row's length. From here on the inner diameter, not the longest row, drives the
		' scale and the tank size.
		If TankData.Tank.Annular.InnerDiameter = 0 Then
			TankData.Tank.Annular.InnerDiameter = TotalRowLength(CommonAtt.MaxPlatesInLongestRow)
		End If
		maxRowLength = TankData.Tank.Annular.InnerDiameter

		CommonAtt.TotalMaxLength = maxRowLength
		DrawData.TankDiameter = maxRowLength

		'Preserve nornal operation in Layout Only mode.
		Try
			' With OverrideZoom the current CommonAtt.Scale is kept, so an existing zoom survives
			' the relayout.
			If OverrideZoom = False Then
				CommonAtt.Scale = SetScale(ctrl, maxRowLength, False)
			End If
			DrawData.TankDiameter = CommonAtt.ScaledTotalMaxLength * CommonAtt.Scale
			FindCentreX(maxRowLength)
			FillCoorStruct(ctrl)

			'must track scroll so that page is not displaced on refresh.
			If ResetScroll Then
				CommonAtt.ScrollOffsetX = 0
				CommonAtt.ScrollOffsetY = 0
			End If
			OldScrollX = CommonAtt.ScrollOffsetX
			OldScrollY = CommonAtt.ScrollOffsetY

			'These demarcate where the tank borders are. 
			DrawData.TankTop = RegionCoordinates.Coor.CtrlBottom
			DrawData.TankSide = RegionCoordinates.Coor.CtrlRight
			DrawData.TankBottom = RegionCoordinates.Coor.CtrlTop
			'Fill in centre row and to the left and right of the centre point on it.
			Try
				' A failure on the starting row abandons the layout, while a failure on any other
				' row only skips that row.
				FillCentreRow(maxRowIndex, CommonAtt.ScrollOffsetX, CommonAtt.ScrollOffsetY)
			Catch
				Exit Sub
			End Try
			'Fill in all of the rows above the centre row.
			For index = 0 To maxRowIndex - 1
				Try
					FillAboveRow(maxRowIndex - 1 - index, CommonAtt.ScrollOffsetX, ctrl)
				Catch ex As Exception
				End Try
			Next
			'Fill in all of the rows below the centre row.
			For index = maxRowIndex + 1 To TankData.Tank.Row.Length - 1
				Try
					FillBelowRow(index, CommonAtt.ScrollOffsetX, ctrl)
				Catch ex As Exception
				End Try
			Next
			'This applies offsets to each plate

			For RowIndex = 0 To TankData.Tank.Row.Length - 1
				Try
					If TankData.Tank.Row(RowIndex).Plates IsNot Nothing Then
						For PlateIndex = 0 To TankData.Tank.Row(RowIndex).Plates.Length - 1
							Try
								DrawData.Row(RowIndex).PlateArr(PlateIndex).PlateRect.X += TankData.Tank.Row(RowIndex).Plates(PlateIndex).OffsetX
								DrawData.Row(RowIndex).PlateArr(PlateIndex).PlateRect.Y += TankData.Tank.Row(RowIndex).Plates(PlateIndex).OffsetY
								DrawData.Row(RowIndex).PlateArr(PlateIndex).PlateRect.X *= CommonAtt.Scale
								DrawData.Row(RowIndex).PlateArr(PlateIndex).PlateRect.Y *= CommonAtt.Scale
								DrawData.Row(RowIndex).PlateArr(PlateIndex).PlateRect.Width *= CommonAtt.Scale
								DrawData.Row(RowIndex).PlateArr(PlateIndex).PlateRect.Height *= CommonAtt.Scale
								DrawData.Row(RowIndex).PlateArr(PlateIndex).PlateRect.X += (RegionCoordinates.Coor.CentreX - ctrl.Left)
								DrawData.Row(RowIndex).PlateArr(PlateIndex).PlateRect.Y += RegionCoordinates.Coor.CentreY
							Catch ex As Exception
							End Try
							' The scroll shift sits outside the inner Try, so it is still applied
							' when the scaling steps failed part way.
							DrawData.Row(RowIndex).PlateArr(PlateIndex).PlateRect.Y += CommonAtt.ScrollOffsetY
							DrawData.Row(RowIndex).PlateArr(PlateIndex).PlateRect.X += CommonAtt.ScrollOffsetX
						Next
					End If
				Catch ex As Exception
				End Try
			Next

			' Tracks and defects are computed only outside layout-only mode. Each later step has
			' its own Try, so one failing does not stop the others. An error in
			' FillTrackCoordinates, however, reaches the outer Catch and skips the remaining steps
			' and the scroll restore.
			If LayoutOnly = False Then
				'Fill all other points.
				FillTrackCoordinates()
				Try
					FillDefectCoordinates()
				Catch ex As Exception
				End Try
				Try
					FillAnnularTrackCoordinates()
				Catch ex As Exception
				End Try
				Try
					FillAnnularDefectCoordinates()
				Catch ex As Exception
				End Try
			End If
			' A new RegionCoordinates is published to DrawData only after all plate rectangles are
			' final.
			Dim CoordinateClass As New RegionCoordinates
			DrawData.Coordinates = CoordinateClass
			' These are the offsets captured after the reset, so ResetScroll leaves both at zero.
			CommonAtt.ScrollOffsetX = OldScrollX
			CommonAtt.ScrollOffsetY = OldScrollY
		Catch
		End Try

	End Sub
	''' <summary>
	''' Scroll is zeroed for this layout and put back on every exit path, so the zoom view is built
	''' unscrolled without losing the main view's offsets. The saved offsets are held as Integer.
	''' </summary>
	Public Sub FillControlZoomBox(Ctrl As Control)
		Dim CurrentScrollX As Integer = CommonAtt.ScrollOffsetX
		Dim CurrentScrollY As Integer = CommonAtt.ScrollOffsetY

		CommonAtt.ScrollOffsetX = 0
		CommonAtt.ScrollOffsetY = 0

		Try
			' This needs rows from an earlier layout: without DrawData.Row, only the scroll
			' restore runs.
			If DrawData.Row IsNot Nothing Then
				Dim maxRowLength As Double
				Dim PlateIndex As Integer
				Dim maxRowIndex As Integer
				Dim RowIndex As Double
				' RowLength is an Integer here, so each row length is converted to a whole number
				' before it is stored and compared, unlike in FillControl.
				Dim RowLength As Integer
				maxRowLength = 0

				'Find centre row (row with the longest width).
				maxRowIndex = FindCentreRow()
				CommonAtt.CentreRow = maxRowIndex
				Try
					DimensionalizeRowStruct()
				Catch
					CommonAtt.ScrollOffsetX = CurrentScrollX
					CommonAtt.ScrollOffsetY = CurrentScrollY
					Exit Sub
				End Try
				IsCanvasInit = True
				For RowIndex = 0 To TankData.Tank.Row.Length - 1
					RowLength = TotalRowLength(RowIndex)
					DrawData.Row(RowIndex).RowLength = RowLength
					If RowLength > maxRowLength Then
						maxRowLength = RowLength
						CommonAtt.MaxPlatesInLongestRow = RowIndex
					End If
				Next

				' Unlike FillControl, there is no fallback for a zero inner diameter. SetScale's
				' return value is also not stored in CommonAtt.Scale here.
				maxRowLength = TankData.Tank.Annular.InnerDiameter
				SetScale(Ctrl, maxRowLength, True)
				CommonAtt.TotalMaxLength = maxRowLength
				DrawData.TankDiameter = maxRowLength

				Try
					' FillCoorStruct runs before FindCentreX here, the reverse of FillControl.
					' CentreY is then set to half the control height, which centres the plates
					' vertically in the zoom control.
					FillCoorStruct(Ctrl)
					Dim regionCoor As New RegionCoordinates
					RegionCoordinates.Coor.CentreY = Ctrl.Height / 2
					Try
						DrawData.TankDiameter = CommonAtt.ScaledTotalMaxLength * CommonAtt.Scale
					Catch ex As Exception
					End Try
					FindCentreX(maxRowLength)
					'These demarcate where the tank borders are. 
					DrawData.TankTop = RegionCoordinates.Coor.CtrlBottom
					DrawData.TankSide = RegionCoordinates.Coor.CtrlRight
					DrawData.TankBottom = RegionCoordinates.Coor.CtrlTop
					'Fill in centre row and to the left and right of the centre point on it.
					Try
						FillCentreRow(maxRowIndex, CommonAtt.ScrollOffsetX, CommonAtt.ScrollOffsetY)
					Catch
						CommonAtt.ScrollOffsetX = CurrentScrollX
						CommonAtt.ScrollOffsetY = CurrentScrollY
						Exit Sub
					End Try
					'Fill in all of the rows above the centre row.
					For index = 0 To maxRowIndex - 1
						Try
							FillAboveRow(maxRowIndex - 1 - index, CommonAtt.ScrollOffsetX, Ctrl)
						Catch ex As Exception
						End Try
					Next

					'Fill in all of the rows below the centre row.
					For index = maxRowIndex + 1 To TankData.Tank.Row.Length - 1
						Try
							FillBelowRow(index, CommonAtt.ScrollOffsetX, Ctrl)
						Catch ex As Exception
						End Try
					Next
					' Same plate conversion as in FillControl, but with no scroll offsets. Plates
					' is not null-checked, so a row without plates is skipped through the
					' row-level Catch.
					For RowIndex = 0 To TankData.Tank.Row.Length - 1
						Try
							For PlateIndex = 0 To TankData.Tank.Row(RowIndex).Plates.Length - 1
								Try
									DrawData.Row(RowIndex).PlateArr(PlateIndex).PlateRect.X += TankData.Tank.Row(RowIndex).Plates(PlateIndex).OffsetX
									DrawData.Row(RowIndex).PlateArr(PlateIndex).PlateRect.Y += TankData.Tank.Row(RowIndex).Plates(PlateIndex).OffsetY
									DrawData.Row(RowIndex).PlateArr(PlateIndex).PlateRect.X *= CommonAtt.Scale
									DrawData.Row(RowIndex).PlateArr(PlateIndex).PlateRect.Y *= CommonAtt.Scale
									DrawData.Row(RowIndex).PlateArr(PlateIndex).PlateRect.Width *= CommonAtt.Scale
									DrawData.Row(RowIndex).PlateArr(PlateIndex).PlateRect.Height *= CommonAtt.Scale
									DrawData.Row(RowIndex).PlateArr(PlateIndex).PlateRect.X += (RegionCoordinates.Coor.CentreX - Ctrl.Left)
									DrawData.Row(RowIndex).PlateArr(PlateIndex).PlateRect.Y += RegionCoordinates.Coor.CentreY
								Catch ex As Exception
								End Try
							Next
						Catch ex As Exception
						End Try
					Next
					Dim coorClass As New RegionCoordinates
					DrawData.Coordinates = coorClass
				Catch ex As Exception
				End Try
			End If
		Catch ex As Exception
		End Try
		CommonAtt.ScrollOffsetX = CurrentScrollX
		CommonAtt.ScrollOffsetY = CurrentScrollY


	End Sub

	''' <summary>
	''' Ignored until CommonAtt.LoadFlag is set. In scrollbar mode the position is
	''' Maximum*2*Percentage, and the negated change from the previous position becomes the shift,
	''' so moving the bar right moves the content left. For example, Maximum 500, Percentage 0.3 and
	''' previous 200 give 300 and a shift of -100. In mouse mode the shift is mouse X minus the
	''' previous value, so the drawing follows the drag.
	''' </summary>
	Public Sub HorMovement(MouseScroll As Boolean)
		Dim HorDif As Integer
		If CommonAtt.LoadFlag = False Then Exit Sub
		If MouseScroll = False Then
			' Both modes keep their reference point in PreviousHScrollBarValue, so the first delta
			' after switching mode is measured against the other mode's stored value.
			HorDif = -(CommonAtt.HScroll.Maximum * 2 * CommonAtt.HScroll.Percentage - CommonAtt.PreviousHScrollBarValue)
			CommonAtt.PreviousHScrollBarValue = CommonAtt.HScroll.Maximum * 2 * CommonAtt.HScroll.Percentage
		Else
			HorDif = CommonAtt.Pic1Mouse.X - CommonAtt.PreviousHScrollBarValue
			CommonAtt.PreviousHScrollBarValue = CommonAtt.Pic1Mouse.X
		End If
		' The delta accumulates in ScrollOffsetX so a later FillControl applies it again, while
		' ScrollHor shifts the rectangles already built.
		CommonAtt.ScrollOffsetX += HorDif
		ScrollHor(HorDif)
	End Sub
	''' <summary>
	''' Adds Xoffset to the X of every rectangle under each plate: the plate itself, its TrackArr
	''' entries with their NotArr and TrackDefect entries, and its TransArr entries with their
	''' NotArr and TransDefect entries. Missing arrays are skipped by the null checks or by a length
	''' of -1. An error outside the inner Try blocks stops the shift for all remaining rows, leaving
	''' the drawing partly moved.
	''' </summary>
	Sub ScrollHor(Xoffset As Integer)
		Try
			For RowIndex = 0 To TankData.Tank.Row.Length - 1
				If GraphicsData.DrawData.Row(RowIndex).PlateArr Is Nothing Then Continue For
				For PlateIndex = 0 To GraphicsData.DrawData.Row(RowIndex).PlateArr.Length - 1
					GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).PlateRect.X += Xoffset
					Dim PlateTrackIndex As Integer
					Dim PlateTransIndex As Integer
					Dim PlateTransNotIndex As Integer
					Dim PlateTransDefectIndex As Integer
					Try
						PlateTrackIndex = GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr.Length - 1
					Catch ex As Exception
						PlateTrackIndex = -1
					End Try
					For TrackIndex = 0 To PlateTrackIndex
						GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr(TrackIndex).Rect.X += Xoffset
						Try
							If GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr(TrackIndex).NotArr IsNot Nothing Then
								For NotIndex = 0 To GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr(TrackIndex).NotArr.Length - 1
									GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr(TrackIndex).NotArr(NotIndex).NotRect.X += Xoffset
								Next
							End If
						Catch ex As Exception
						End Try
						Try
							If GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr(TrackIndex).TrackDefect IsNot Nothing Then
								For DefectIndex = 0 To GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr(TrackIndex).TrackDefect.Length - 1
									GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr(TrackIndex).TrackDefect(DefectIndex).Rect.X += Xoffset
								Next
							End If
						Catch ex As Exception
						End Try
					Next
					If GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr IsNot Nothing Then
						Try
							PlateTransIndex = GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr.Length - 1
						Catch ex As Exception
							' Continue For here resumes the plate loop, which skips the rest of
							' this plate.
							Continue For
						End Try
						For TransIndex = 0 To PlateTransIndex
							GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr(TransIndex).TransRect.X += Xoffset
							If GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr(TransIndex).NotArr IsNot Nothing Then
								Try
									PlateTransNotIndex = GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr(TransIndex).NotArr.Length - 1
								Catch ex As Exception
									PlateTransNotIndex = -1
								End Try
								For TransNotIndex = 0 To PlateTransNotIndex
									GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr(TransIndex).NotArr(TransNotIndex).NotRect.X += Xoffset
								Next
							End If
							If GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr(TransIndex).TransDefect IsNot Nothing Then
								Try
									PlateTransDefectIndex = GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr(TransIndex).TransDefect.Length - 1
								Catch ex As Exception
									' Continue For here resumes the TransArr loop at its next
									' entry.
									Continue For
								End Try
								For DefectIndex = 0 To PlateTransDefectIndex
									GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr(TransIndex).TransDefect(DefectIndex).Rect.X += Xoffset
								Next
							End If
						Next

					End If
				Next
			Next
		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' Vertical counterpart of HorMovement, using VScroll, mouse Y, PreviousVScrollBarValue and
	''' ScrollOffsetY.
	''' </summary>
	Public Sub VertMovement(MouseScroll As Boolean)
		If CommonAtt.LoadFlag = False Then Exit Sub
		Dim VertDif As Integer
		If MouseScroll = False Then
			VertDif = -(CommonAtt.VScroll.Maximum * 2 * CommonAtt.VScroll.Percentage - CommonAtt.PreviousVScrollBarValue)
			CommonAtt.PreviousVScrollBarValue = CommonAtt.VScroll.Maximum * 2 * CommonAtt.VScroll.Percentage
		Else
			VertDif = CommonAtt.Pic1Mouse.Y - CommonAtt.PreviousVScrollBarValue
			CommonAtt.PreviousVScrollBarValue = CommonAtt.Pic1Mouse.Y
		End If
		CommonAtt.ScrollOffsetY += VertDif
		ScrollVert(VertDif)
	End Sub

	''' <summary>
	''' Same walk as ScrollHor, but on Y. The NotArr and TransDefect of TransArr entries have no
	''' null checks: a missing NotArr gives a length of -1 through the Catch, and a missing
	''' TransDefect moves on to the next TransArr entry.
	''' </summary>
	Sub ScrollVert(YOffset As Integer)
		Try
			For RowIndex = 0 To TankData.Tank.Row.Length - 1
				If GraphicsData.DrawData.Row(RowIndex).PlateArr Is Nothing Then Continue For
				For PlateIndex = 0 To GraphicsData.DrawData.Row(RowIndex).PlateArr.Length - 1
					GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).PlateRect.Y += YOffset
					Dim PlateTrackIndex As Integer
					Dim PlateTransIndex As Integer
					Dim PlateTransNotIndex As Integer
					Dim PlateTransDefectIndex As Integer
					Try
						PlateTrackIndex = GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr.Length - 1
					Catch ex As Exception
						PlateTrackIndex = -1
					End Try
					' An error on one track stops the remaining tracks of this plate, but its
					' TransArr entries are still shifted.
					Try
						For TrackIndex = 0 To PlateTrackIndex
							GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr(TrackIndex).Rect.Y += YOffset
							Try
								If GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr(TrackIndex).NotArr IsNot Nothing Then
									For NotIndex = 0 To GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr(TrackIndex).NotArr.Length - 1
										GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr(TrackIndex).NotArr(NotIndex).NotRect.Y += YOffset
									Next
								End If
							Catch ex As Exception
							End Try
							Try
								If GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr(TrackIndex).TrackDefect IsNot Nothing Then
									For DefectIndex = 0 To GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr(TrackIndex).TrackDefect.Length - 1
										GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TrackArr(TrackIndex).TrackDefect(DefectIndex).Rect.Y += YOffset
									Next
								End If
							Catch ex As Exception
							End Try
						Next
					Catch ex As Exception
					End Try

					If GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr IsNot Nothing Then
						Try
							PlateTransIndex = GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr.Length - 1
						Catch ex As Exception
							Continue For
						End Try

						For TransIndex = 0 To PlateTransIndex
							GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr(TransIndex).TransRect.Y += YOffset
							Try
								PlateTransNotIndex = GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr(TransIndex).NotArr.Length - 1
							Catch ex As Exception
								PlateTransNotIndex = -1
							End Try

							For TransNotIndex = 0 To PlateTransNotIndex
								GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr(TransIndex).NotArr(TransNotIndex).NotRect.Y += YOffset
							Next
							Try
								PlateTransDefectIndex = GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr(TransIndex).TransDefect.Length - 1
							Catch ex As Exception
								Continue For
							End Try
							For DefectIndex = 0 To PlateTransDefectIndex
								GraphicsData.DrawData.Row(RowIndex).PlateArr(PlateIndex).TransArr(TransIndex).TransDefect(DefectIndex).Rect.Y += YOffset
							Next
						Next

					End If

				Next
			Next
		Catch ex As Exception
		End Try
	End Sub
End Class
