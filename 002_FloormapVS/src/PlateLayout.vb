' Draws the tank's plate layout onto a control and lets the user drag and scroll the drawn plates.
' DrawLayout saves the shared scale, zoom and scroll values in CommonAtt, has FillGraphicData and
' DrawGraphicData render the layout, then puts the saved values back so the other view keeps its
' own settings. MouseDown records cursor-to-plate offsets for the plates chosen by
' Select_Plate_Move_Method. DrawMovePath previews a move as red outlines, and MouseUp redraws. The
' movement methods turn scroll bar or mouse changes into pixel deltas that ScrollHor and
' ScrollVert add to every plate rectangle in LayoutTank.
Imports FloormapVS.GraphicsData
Imports FloormapVS.Common
Imports FloormapVS.Forms

Public Class PlateLayout
    ''' <summary>
    ''' Each DrawLayout copies these canvas fields from the shared RegionCoordinates.Coor, so they
    ''' describe the control that was drawn last.
    ''' </summary>
    Public Shared CanvasWidth As Double
    Public Shared CanvasHeight As Double
    Public Shared CanvasLeft As Double
    Public Shared CanvasRight As Double
    Public Shared CanvasTop As Double
    Public Shared CanvasBottom As Double
    Public Shared CanvasXCentre As Double
    Public Shared CanvasYCentre As Double
    Public Shared CentreX As Double
    Public Shared CentreY As Double
    Public Shared Scale As Double

    ''' <summary>
    ''' Fits MaxLength into the control's shorter side, then multiplies by the zoom trackbar value
    ''' divided by ten. Example: a 400 by 600 control, MaxLength 200 and trackbar 10 give 400 / 200
    ''' * 1 = 2. A zero MaxLength returns Nothing, which is 0 for a Double, and leaves both
    ''' CommonAtt scales unchanged.
    ''' </summary>
    Public Function SetScale(ctrl As Control, MaxLength As Integer) As Double
        If MaxLength = 0 Then Return Nothing

        Dim NewScale As Double
        If ctrl.Width < ctrl.Height Then
            NewScale = CDbl(ctrl.Width) / MaxLength * (FormParent.TrackBar18.Value / 10)
        Else
            NewScale = CDbl(ctrl.Height) / MaxLength * (FormParent.TrackBar18.Value / 10)
        End If

        ' Shows the inputs of the scale on Label131 for inspection.
        FormParent.Label131.Text = "XScale: " + CStr(NewScale) +
                                    vbCrLf +
                                    "ctrl.Width: " + CStr(ctrl.Width) +
                                    vbCrLf +
                                    "MaxLength: " + CStr(MaxLength) +
                                    vbCrLf +
                                    " (Forms.FormParent.TrackBar18.Value / 10): " + CStr(FormParent.TrackBar18.Value / 10)
        ' Both the layout scale and the general scale take the new value; DrawLayout later
        ' restores the general one.
        CommonAtt.LayoutScale = NewScale
        CommonAtt.Scale = NewScale
        Return NewScale
    End Function
    Public Sub DrawLayout(Ctrl As Control, ResetScroll As Boolean)     'This procedure draws the layout image onto the FormBack.Ctrl_Layout control.

        If FormParent Is Nothing Then Exit Sub

        Dim Wrt As New DrawGraphicData
        Dim G As New FillGraphicData

        ' Keeps a reference to the current tank so it can be put back into TankData.Tank once the
        ' layout has been drawn.
        TankData.TEMP_Tank = TankData.Tank
        Dim XFac As Double
        Dim YFac As Double
        Dim PlateWidth As Double
        Dim PlateAspect As Double
        Dim NewWidth, NewHeight As Double

        Dim TempZoomFactor As Double = CommonAtt.ZoomFactor
        Dim TempScale As Double = CommonAtt.Scale

        ' The zoom trackbar overrides the shared zoom only while the layout is drawn; the saved
        ' value is restored at the end.
        CommonAtt.ZoomFactor = FormParent.TrackBar18.Value / 10

        ' The scroll offsets are saved before drawing and written back as the last step.
        Dim TEMPCommonAtt_CtrlScrollOffsetX As Double = CommonAtt.ScrollOffsetX
        Dim TEMPCommonAtt_CtrlScrollOffsetY As Double = CommonAtt.ScrollOffsetY
        Dim TEMPCommonAtt_LayoutScale As Double = CommonAtt.LayoutScale
        G.FillControl(Ctrl, ResetScroll, True, False) 'Fills the 'Scan()' array with the required data for the selected row/plate/part

        Dim CTRLDIMS As New RegionCoordinates
        ' The canvas fields are read from RegionCoordinates.Coor after FillControl has run for
        ' this control.
        CentreX = RegionCoordinates.Coor.CentreX
        CentreY = RegionCoordinates.Coor.CentreY
        CanvasBottom = RegionCoordinates.Coor.CtrlBottom
        CanvasHeight = RegionCoordinates.Coor.CtrlHeight
        CanvasLeft = RegionCoordinates.Coor.CtrlLeft
        CanvasRight = RegionCoordinates.Coor.CtrlRight
        CanvasTop = RegionCoordinates.Coor.CtrlTop
        CanvasWidth = RegionCoordinates.Coor.CtrlWidth
        Scale = CommonAtt.Scale

        Dim PlateData As New GraphicsData
        ' LayoutTank takes the DrawData rectangles. PlatePath, ScrollHor, ScrollVert and MouseDown
        ' later read and shift these.
        PlateData.LayoutTank = PlateData.DrawData

        Wrt.DrawControlLayout(Ctrl, True, False) 'Draws 'Scan()' data to the control
        Dim C As New Common
        Ctrl.Update()

        ' After drawing, the tank is stored as the layout copy and the saved tank is restored.
        ' LayoutScale keeps the scale the layout was drawn at, because MouseOver divides by it.
        ' Scale and ZoomFactor go back to the other view's values.
        TankData.LayoutTank = TankData.Tank
        TankData.Tank = TankData.TEMP_Tank
        CommonAtt.LayoutScale = CommonAtt.Scale
        CommonAtt.Scale = TempScale
        CommonAtt.ZoomFactor = TempZoomFactor

        ' The layout's own scroll offsets are kept before the saved offsets of the other view
        ' overwrite them.
        CommonAtt.PreviousLayoutScrollOffsetX = CommonAtt.ScrollOffsetX
        CommonAtt.PreviousLayoutScrollOffsetY = CommonAtt.ScrollOffsetY


        CommonAtt.ScrollOffsetX = TEMPCommonAtt_CtrlScrollOffsetX
        CommonAtt.ScrollOffsetY = TEMPCommonAtt_CtrlScrollOffsetY

    End Sub
    ''' <summary>
    ''' Writes the row and plate under the cursor to the status bar, taken from CommonAtt.LayoutRow
    ''' and LayoutPlate. Any exception is shown in a message box.
    ''' </summary>
    Public Sub MouseOver(ByVal e As MouseEventArgs)
        'Procedure stops the status bar flashing as it changes the text contained within it

        Dim TempRow As Integer
        Dim TempPlate As Integer

        TempRow = CommonAtt.LayoutRow
        TempPlate = CommonAtt.LayoutPlate

        If CommonAtt.ShowReference Then
            Dim C = CommonAtt
            ' Converts the pixel distance from the reference point into layout units. Example: e.X
            ' 250, ReferenceLayoutX 150 and LayoutScale 2 give a LayoutDiffX of 50.
            Dim LayoutDiffX As Double = (e.X - CommonAtt.ReferenceLayoutX) / CommonAtt.LayoutScale
            Dim LayoutDiffY As Double = (e.Y - CommonAtt.ReferenceLayoutY) / CommonAtt.LayoutScale
            CommonAtt.LayoutDiffX = LayoutDiffX
            CommonAtt.LayoutDiffY = LayoutDiffY
            Try
                FormParent.StatusBar1.Panels(1).Text = ""
                FormParent.SetRowPlateTextStatusBar(TempRow, TempPlate)
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
        Else
            Try
                FormParent.SetRowPlateTextStatusBar(TempRow, TempPlate)
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Runs the layout search first, then treats LayoutRow and LayoutPlate as 1-based values. It
    ''' redraws the layout and stores the cursor-to-plate offsets that a drag will need.
    ''' </summary>
    Public Sub MouseDown(ByVal e As MouseEventArgs, ctrl As Control)
        Dim FindRowPlate As New SearchRowPlate

        FindRowPlate.SearchRowPlateLayout(e, False)
        Dim GD As New GraphicsData

        ' Converts to 0-based indices into the LayoutTank rows and their plate arrays.
        Dim TabPlate As Integer = CommonAtt.LayoutRow - 1
        Dim TabPart As Integer = CommonAtt.LayoutPlate - 1

        Dim Wrt As New DrawGraphicData
        Wrt.DrawControlLayout(ctrl, True, True)

        Try
            Select Case CommonAtt.Select_Plate_Move_Method
                ' For a single plate, the offset from the cursor to the plate's top-left corner is
                ' kept, so a drag keeps the grabbed point under the cursor.
                Case 0
                    'This option selects the plate which has been clicked on. 

                    CommonAtt.CursorDiffX = e.X - GD.LayoutTank.Row(TabPlate).PlateArr(TabPart).PlateRect.X
                    CommonAtt.CursorDiffY = e.Y - GD.LayoutTank.Row(TabPlate).PlateArr(TabPart).PlateRect.Y

                ' Counts the plates in every row from row 0 up to the selected row. It then stores
                ' one offset pair per plate, in row order, in CursorDiffX_loop and
                ' CursorDiffY_loop. Example: rows 0 and 1 with 3 and 2 plates and LayoutRow 2 give
                ' TotalPlate 5 and arrays indexed 0 to 5. RowPlate fills 0 to 4.
                Case 1
                    'This option moves the selected plate and all the plates to the right of the selected plate. 
                    Dim TotalPlate As Integer
                    Dim RowPlate As Integer

                    Dim LastPlateInSelectedRow As Integer
                    Dim TotalPlatesBelowSelected As Integer

                    Dim StartRow As Integer
                    Dim LastRow As Integer

                    Dim T As New TankData

                    'Gets the last plate in the selected row
                    StartRow = CommonAtt.LayoutRow - 1

                    LastRow = StartRow


                    For TabPlate = 0 To LastRow
                        ' A row whose Plates array is Nothing throws here and counts as a single
                        ' plate with last index 0.
                        Try
                            LastPlateInSelectedRow = TankData.Tank.Row(TabPlate).Plates.Length - 1
                        Catch ex As Exception
                            LastPlateInSelectedRow = 0
                        End Try

                        For TabPart = 0 To LastPlateInSelectedRow
                            TotalPlate += 1
                        Next
                    Next

                    ' ReDim takes an upper bound, so each array has TotalPlate + 1 slots, one more
                    ' than is filled.
                    ReDim CommonAtt.CursorDiffX_loop(TotalPlate)
                    ReDim CommonAtt.CursorDiffY_loop(TotalPlate)
                    RowPlate = 0
                    For TabPlate = 0 To LastRow
                        Try
                            LastPlateInSelectedRow = TankData.Tank.Row(TabPlate).Plates.Length - 1
                        Catch ex As Exception
                            LastPlateInSelectedRow = 0
                        End Try
                        For TabPart = 0 To LastPlateInSelectedRow
                            CommonAtt.CursorDiffX_loop(RowPlate) = e.X - GD.LayoutTank.Row(TabPlate).PlateArr(TabPart).PlateRect.X
                            CommonAtt.CursorDiffY_loop(RowPlate) = e.Y - GD.LayoutTank.Row(TabPlate).PlateArr(TabPart).PlateRect.Y
                            RowPlate += 1
                        Next
                    Next
                ' Same counting and filling as case 1, but over the selected row and every row
                ' after it.
                Case 2
                    'This option moves all the plates below the selected plate only. 

                    Dim TotalPlate As Integer
                    Dim RowPlate As Integer

                    Dim LastPlateInSelectedRow As Integer
                    Dim TotalPlatesBelowSelected As Integer

                    Dim StartRow As Integer
                    Dim LastRow As Integer

                    Dim T As New TankData

                    'Gets the last plate in the selected row
                    StartRow = CommonAtt.LayoutRow - 1


                    For TabPlate = StartRow To TankData.Tank.Row.Length - 1
                        Try
                            LastPlateInSelectedRow = TankData.Tank.Row(TabPlate).Plates.Length - 1
                        Catch ex As Exception
                            LastPlateInSelectedRow = 0
                        End Try

                        For TabPart = 0 To LastPlateInSelectedRow
                            TotalPlate += 1
                        Next
                    Next

                    ReDim CommonAtt.CursorDiffX_loop(TotalPlate)
                    ReDim CommonAtt.CursorDiffY_loop(TotalPlate)
                    RowPlate = 0
                    For TabPlate = StartRow To TankData.Tank.Row.Length - 1


                        Try
                            LastPlateInSelectedRow = TankData.Tank.Row(TabPlate).Plates.Length - 1
                        Catch ex As Exception
                            LastPlateInSelectedRow = 0
                        End Try
                        For TabPart = 0 To LastPlateInSelectedRow
                            CommonAtt.CursorDiffX_loop(RowPlate) = e.X - GD.LayoutTank.Row(TabPlate).PlateArr(TabPart).PlateRect.X
                            CommonAtt.CursorDiffY_loop(RowPlate) = e.Y - GD.LayoutTank.Row(TabPlate).PlateArr(TabPart).PlateRect.Y
                            RowPlate += 1
                        Next

                    Next

                ' The arrays are sized for the selected row and all rows after it, but only the
                ' selected row's plates are stored, starting at index 0.
                Case 3
                    Dim TotalPlate As Integer
                    Dim RowPlate As Integer

                    Dim LastPlateInSelectedRow As Integer
                    Dim TotalPlatesBelowSelected As Integer

                    Dim StartRow As Integer
                    Dim LastRow As Integer

                    Dim T As New TankData

                    'Gets the last plate in the selected row
                    StartRow = CommonAtt.LayoutRow - 1


                    TotalPlate = 0
                    For TabPlate = StartRow To TankData.Tank.Row.Length - 1
                        Try
                            LastPlateInSelectedRow = TankData.Tank.Row(TabPlate).Plates.Length - 1
                        Catch ex As Exception
                            LastPlateInSelectedRow = 0
                        End Try

                        For TabPart = 0 To LastPlateInSelectedRow
                            TotalPlate += 1
                        Next
                    Next

                    ReDim CommonAtt.CursorDiffX_loop(TotalPlate)
                    ReDim CommonAtt.CursorDiffY_loop(TotalPlate)


                    Try
                        LastPlateInSelectedRow = TankData.Tank.Row(StartRow).Plates.Length - 1
                    Catch ex As Exception
                        LastPlateInSelectedRow = 0
                    End Try
                    RowPlate = 0
                    For TabPart = 0 To LastPlateInSelectedRow
                        CommonAtt.CursorDiffX_loop(RowPlate) = e.X - GD.LayoutTank.Row(StartRow).PlateArr(TabPart).PlateRect.X
                        CommonAtt.CursorDiffY_loop(RowPlate) = e.Y - GD.LayoutTank.Row(StartRow).PlateArr(TabPart).PlateRect.Y
                        RowPlate += 1
                    Next
            End Select

        Catch ex As Exception
            ' Any failure in the cases, such as a missing LayoutTank row or plate, zeroes the
            ' single-plate offsets. Loop entries already written stay as they are.
            CommonAtt.CursorDiffX = 0
            CommonAtt.CursorDiffY = 0
        End Try
    End Sub
    ''' <summary>
    ''' Zeroes OffsetX and OffsetY of every plate in the current tank. A row with no Plates array
    ''' throws on Length, and the empty Catch skips it.
    ''' </summary>
    Public Sub ResetPlatePositions()
        Dim T As New TankData
        Dim TabPlate As Integer
        Dim TabPart As Integer


        For TabPlate = 0 To TankData.Tank.Row.Length - 1

            Try
                For TabPart = 0 To TankData.Tank.Row(TabPlate).Plates.Length - 1
                    TankData.Tank.Row(TabPlate).Plates(TabPart).OffsetY = 0
                    TankData.Tank.Row(TabPlate).Plates(TabPart).OffsetX = 0
                Next
            Catch ex As Exception

            End Try

        Next


    End Sub
    Public Sub MouseUp(ByVal e As MouseEventArgs, ctrl As Control)

        ' Redraws without resetting the scroll position, so the layout stays where the user left
        ' it.
        DrawLayout(ctrl, False)


        GC.Collect()
    End Sub
    ''' <summary>
    ''' Adds every layout plate, shifted by the offsets, to one path. It draws the cached LAYOUTBMP
    ''' and the red path onto the off-screen bitmap bm2, then copies bm2 to the control in one
    ''' DrawImage call. LAYOUTBMP itself is not changed. The output goes through CreateGraphics, so
    ''' the next repaint or redraw of the control replaces it.
    ''' </summary>
    Public Sub DrawMovePath(ctrl As PictureBox, XOffset As Integer, YOffset As Integer)
        Try
            Using bb As New System.Drawing.Drawing2D.GraphicsPath, bm2 As New System.Drawing.Bitmap(ctrl.Width, ctrl.Height), penpath As New Pen(Color.Red)
                Using gr As System.Drawing.Graphics = Graphics.FromImage(bm2), cg As System.Drawing.Graphics = ctrl.CreateGraphics
                    PlatePath(bb, XOffset, YOffset)
                    gr.DrawImage(CommonAtt.LAYOUTBMP, 0, 0)
                    penpath.Width = 2
                    gr.DrawPath(penpath, bb)
                    gr.Flush()
                    cg.DrawImage(bm2, 0, 0)
                End Using
            End Using
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Loops over as many rows as TankData.Tank has but reads LayoutTank's rows. The first row that
    ''' throws ends the whole loop through Exit For, so later rows get no outline.
    ''' </summary>
    Public Sub PlatePath(gr As System.Drawing.Drawing2D.GraphicsPath, XOffset As Integer, YOffset As Integer)
        Dim PlateData As New GraphicsData
        Try
            Dim T As New TankData
            Dim TabPlate As Integer
            Dim TabPart As Integer
            Dim r As RectangleF

            For TabPlate = 0 To TankData.Tank.Row.Length - 1

                Try
                    For TabPart = 0 To LayoutTank.Row(TabPlate).PlateArr.Length - 1
                        ' RectangleF is a structure, so r is a copy and shifting it leaves the
                        ' stored rectangle unchanged.
                        r = LayoutTank.Row(TabPlate).PlateArr(TabPart).PlateRect
                        r.X += XOffset
                        r.Y += YOffset
                        gr.AddRectangle(r)
                    Next
                Catch ex As Exception
                    Exit For
                End Try

            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing until LoadFlag is set. With the scroll bar, the position is Maximum * 2 *
    ''' Percentage and the offset is the previous position minus the new one. Example: Maximum 500
    ''' and Percentage 0.3 give 300; a previous value of 200 gives xOffset -100, moving the plates
    ''' 100 pixels left. With the mouse, the offset is the change in mouse X. The Double result is
    ''' rounded when it is assigned to the Integer.
    ''' </summary>
    Public Sub LayoutHorMovement(ByVal MouseScroll As Boolean)
        'Used to move the graphical objects 

        'Used 'PreviousLayoutXYZScrollbar value as this variable is used within the function 'MouseDown', Moving
        If CommonAtt.LoadFlag = False Then Exit Sub
        Dim xOffset As Integer
        If MouseScroll = False Then
            ' Like HorMovement, this passes the change since the last call, previous position
            ' minus new, rather than the scroll bar's position.
            xOffset = -(CommonAtt.LayoutHScroll.Maximum * 2 * CommonAtt.LayoutHScroll.Percentage - CommonAtt.PreviousLayoutHScrollBarValue)
            CommonAtt.PreviousLayoutHScrollBarValue = CommonAtt.LayoutHScroll.Maximum * 2 * CommonAtt.LayoutHScroll.Percentage

        Else
            xOffset = CommonAtt.LayoutMouse.X - CommonAtt.PreviousLayoutHScrollBarValue
            CommonAtt.PreviousLayoutHScrollBarValue = CommonAtt.LayoutMouse.X
        End If
        Me.ScrollHor(xOffset)

        ' Unlike HorMovement, which adds to LayoutXMovment, this keeps its running total in
        ' prevXOffset.
        CommonAtt.prevXOffset += xOffset

    End Sub
    ''' <summary>
    ''' Uses the same offset steps as LayoutHorMovement, but adds the offset to LayoutXMovment
    ''' before shifting the plates.
    ''' </summary>
    Public Sub HorMovement(ByVal MouseScroll As Boolean)
        'Used to move the graphical objects 

        'Used 'PreviousLayoutXYZScrollbar value as this variable is used within the function 'MouseDown', Moving
        If CommonAtt.LoadFlag = False Then Exit Sub
        Dim xOffset As Integer
        If MouseScroll = False Then
            xOffset = -(CommonAtt.LayoutHScroll.Maximum * 2 * CommonAtt.LayoutHScroll.Percentage - CommonAtt.PreviousLayoutHScrollBarValue)
            CommonAtt.PreviousLayoutHScrollBarValue = CommonAtt.LayoutHScroll.Maximum * 2 * CommonAtt.LayoutHScroll.Percentage

        Else
            xOffset = CommonAtt.LayoutMouse.X - CommonAtt.PreviousLayoutHScrollBarValue
            CommonAtt.PreviousLayoutHScrollBarValue = CommonAtt.LayoutMouse.X
        End If
        CommonAtt.LayoutXMovment += xOffset
        Me.ScrollHor(xOffset)

    End Sub
    ''' <summary>
    ''' Adds Xoffset to the X of every rectangle in LayoutTank. The Try covers only the update, so
    ''' each LayoutTank row up to the current tank's row count must have a PlateArr.
    ''' </summary>
    Public Sub ScrollHor(ByVal Xoffset As Integer)
        Dim PlateData As New GraphicsData
        Dim T As New TankData
        Dim TabPlate As Integer
        Dim TabPart As Integer

        For TabPlate = 0 To TankData.Tank.Row.Length - 1

            For TabPart = 0 To LayoutTank.Row(TabPlate).PlateArr.Length - 1
                Try
                    LayoutTank.Row(TabPlate).PlateArr(TabPart).PlateRect.X += Xoffset
                Catch ex As Exception

                End Try
            Next
        Next

    End Sub

    ''' <summary>
    ''' Vertical counterpart of LayoutHorMovement, with the same previous-minus-new rule applied to
    ''' the vertical scroll bar or mouse Y. It adds to LayoutYMovment and shows the values on
    ''' Label131.
    ''' </summary>
    Public Sub LayoutVertMovement(ByVal MouseScroll As Boolean)
        'Used to move the graphical objects 

        'Used 'PreviousLayoutXYZScrollbar value as this variable is used within the function 'MouseDown', Moving
        If CommonAtt.LoadFlag = False Then Exit Sub
        Dim YOffset As Integer
        If MouseScroll = False Then


            YOffset = -(CommonAtt.LayoutVScroll.Maximum * 2 * CommonAtt.LayoutVScroll.Percentage - CommonAtt.PreviousLayoutVScrollBarValue)
            CommonAtt.PreviousLayoutVScrollBarValue = CommonAtt.LayoutVScroll.Maximum * 2 * CommonAtt.LayoutVScroll.Percentage
        Else
            YOffset = CommonAtt.LayoutMouse.Y - CommonAtt.PreviousLayoutVScrollBarValue
            CommonAtt.PreviousLayoutVScrollBarValue = CommonAtt.LayoutMouse.Y
        End If

        CommonAtt.LayoutYMovment += YOffset

        FormParent.Label131.Text = "Common.CommonAtt.LayoutMouse.y " + CStr(CommonAtt.LayoutMouse.Y) +
                                    vbCrLf +
                                    "Common.CommonAtt.PreviousLayoutVScrollBarValue " + CStr(CommonAtt.PreviousLayoutVScrollBarValue) +
                                    vbCrLf +
                                  "Common.CommonAtt.LayoutYMovment " + CStr(CommonAtt.LayoutYMovment) + "yOffset " + CStr(YOffset) +
                                    vbCrLf

        ScrollVert(YOffset)

    End Sub
    ''' <summary>
    ''' Follows the same steps as LayoutVertMovement, including the label output.
    ''' </summary>
    Public Sub VertMovement(ByVal MouseScroll As Boolean)
        'Used to move the graphical objects 

        'Used 'PreviousLayoutXYZScrollbar value as this variable is used within the function 'MouseDown', Moving
        If CommonAtt.LoadFlag = False Then Exit Sub
        Dim YOffset As Integer

        If MouseScroll = False Then

            YOffset = -(CommonAtt.LayoutVScroll.Maximum * 2 * CommonAtt.LayoutVScroll.Percentage - CommonAtt.PreviousLayoutVScrollBarValue)
            CommonAtt.PreviousLayoutVScrollBarValue = CommonAtt.LayoutVScroll.Maximum * 2 * CommonAtt.LayoutVScroll.Percentage
        Else
            YOffset = CommonAtt.LayoutMouse.Y - CommonAtt.PreviousLayoutVScrollBarValue
            CommonAtt.PreviousLayoutVScrollBarValue = CommonAtt.LayoutMouse.Y
        End If

        CommonAtt.LayoutYMovment += YOffset
        FormParent.Label131.Text = "Common.CommonAtt.LayoutMouse.y " + CStr(CommonAtt.LayoutMouse.Y) +
                                    vbCrLf +
                                    "Common.CommonAtt.PreviousLayoutVScrollBarValue " + CStr(CommonAtt.PreviousLayoutVScrollBarValue) +
                                    vbCrLf +
                                  "Common.CommonAtt.LayoutYMovment " + CStr(CommonAtt.LayoutYMovment) + "yOffset " + CStr(YOffset) +
                                    vbCrLf

        ScrollVert(YOffset)

    End Sub
    ''' <summary>
    ''' Adds YOffset to the Y of every rectangle in LayoutTank, with the same row precondition as
    ''' ScrollHor.
    ''' </summary>
    Public Sub ScrollVert(ByVal YOffset As Integer)
        Dim PlateData As New GraphicsData
        Dim T As New TankData
        Dim TabPlate As Integer
        Dim TabPart As Integer

        For TabPlate = 0 To TankData.Tank.Row.Length - 1

            For TabPart = 0 To LayoutTank.Row(TabPlate).PlateArr.Length - 1
                Try
                    LayoutTank.Row(TabPlate).PlateArr(TabPart).PlateRect.Y += YOffset
                Catch ex As Exception

                End Try
            Next
        Next



    End Sub
End Class
