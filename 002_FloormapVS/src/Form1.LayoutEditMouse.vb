' Drives the tank layout editing view in LayoutPic: opening and closing it, previewing dragged
' plates as red outlines, panning with the right button, snapping a dragged outline to a chosen
' target plate, and picking that target through a dialog. It also removes a patch plate from its
' array and parses the manway diameter. MouseDown records the press point in
' CommonAtt.ReferenceLayoutX/Y and PrevAllTankX/Y, and MouseMove measures every offset from those
' values, converted to layout units through LayoutScale. Snap_checking and Snapto_drawing both
' read the target plate's edges from GraphicsData.LayoutTank through LayoutRow_SnapTo and
' LayoutPlate_SnapTo, which ShowLayoutPicPlateSnapToSelector sets. While SnapTo_button_pressed is
' True, both mouse handlers do nothing.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing.Text.TextRenderingHint
Imports System.Linq.Expressions
Imports System.Math
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Windows.Forms.DataFormats
Imports System.Xml.Serialization
Imports Newtonsoft.Json
Imports MilaBex
Imports Unit
Imports Unit_Conversion.UnitConverter
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pen for the centre cross, which MouseMove and MouseDown draw over the layout only when
    ''' ShowCentreAxis is True.
    ''' </summary>
    Dim CentrePen As Pen
    Dim ShowCentreAxis As Boolean
    ''' <summary>
    ''' True while the layout modification view is open; Button41_Click reads it to decide whether
    ''' to open or close the view.
    ''' </summary>
    Public TankLayoutButton As Boolean
    ''' <summary>
    ''' Last pointer position seen during a right-button pan. MouseDown resets it to the press
    ''' point, so each MouseMove adds only the movement since the previous event.
    ''' </summary>
    Private PrevAllTankX As Integer
    Private PrevAllTankY As Integer
    ''' <summary>
    ''' While True, LayoutPic_MouseDown and LayoutPic_MouseMove skip all their work.
    ''' ShowLayoutPicPlateSnapToSelector sets it back to False when it ends.
    ''' </summary>
    Public SnapTo_button_pressed As Boolean

    Friend WithEvents Label1 As System.Windows.Forms.Label

    ''' <summary>
    ''' Removes the patch at SelectedPatch by shifting each later patch down one slot and then
    ''' cutting the last slot. Example: four patches and SelectedPatch 1 move entries 2 and 3 into 1
    ''' and 2, and the array then keeps upper bound 2, leaving three. The annular branch works on
    ''' the current annular patch set; the other branch works on the plate at PlateCoor, whose
    ''' 1-based Row and Plate need the -1.
    ''' </summary>
    Private Sub MenuItem38_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem38.Click
        If CommonAtt.DrawAnnularPlate = True Then
            For i = SelectedPatch To AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate.Length - 2
                AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate(i) = AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate(i + 1)
            Next
            ' After the shift the last element is a copy of the one before it, so an upper bound
            ' of Length-2 drops exactly that copy. With a single patch the loop does not run and
            ' the array becomes empty.
            ReDim Preserve AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate(AnnularPatches.Annular_Patch(CommonAtt.AnnularIndex).PatchPlate.Length - 2)
            DrawAnnularPlate()
        Else
            Dim patch = New Patch
            For i = SelectedPatch To TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate.Length - 2
                TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(i) = TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(i + 1)
            Next
            ReDim Preserve TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate.Length - 2)
            ' The redraw is wrapped so that a drawing failure leaves the shortened array in place
            ' and discards the error.
            Try
                Dim drawplate As New DrawPlate
                drawplate.OnlyDraw(PictureBox3)
            Catch

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Keeps TankData.Tank and CommonAtt holding the same manway diameter. If Measure_ConvertToMM
    ''' throws on partial or invalid text, both fall back to 1000.
    ''' </summary>
    Private Sub TextBox22_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox22.TextChanged
        Try
            TankData.Tank.ManwayDiameter = Measure_ConvertToMM(TextBox22.Text)
            CommonAtt.ManwayDiameter = TankData.Tank.ManwayDiameter
        Catch ex As Exception
            TankData.Tank.ManwayDiameter = 1000
            CommonAtt.ManwayDiameter = TankData.Tank.ManwayDiameter
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the layout modification view. Opening it resets the layout scroll offsets and the
    ''' stored scrollbar values to zero before drawing. Closing it only hides the panel and picture
    ''' and keeps those values.
    ''' </summary>
    Private Sub Button41_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button41.Click

        If TankLayoutButton = False Then
            CommonAtt.LayoutScrollOffsetX = 0.0
            CommonAtt.LayoutScrollOffsetY = 0.0
            CommonAtt.PreviousLayoutHScrollBarValue = 0.0
            CommonAtt.PreviousLayoutVScrollBarValue = 0.0
            ' A wait cursor is shown during the full draw, and DoEvents lets the newly shown panel
            ' and picture paint before that draw starts.
            Cursor.Current = Cursors.WaitCursor
            Button41.Text = "Close Tank Layout Modification"
            Panel43.Left = 0
            Panel43.Visible = True
            TankLayoutButton = True
            LayoutPic.BringToFront()
            LayoutPic.Visible = True
            Application.DoEvents()
            Dim plate = New PlateLayout
            plate.DrawLayout(LayoutPic, True)

            Cursor.Current = Cursors.Default
        Else
            TankLayoutButton = False
            Panel43.Visible = False
            Button41.Text = "Tank Layout Modification"
            LayoutPic.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Redraws the layout with False as the second argument, where opening the view in
    ''' Button41_Click passes True.
    ''' </summary>
    Private Sub DrawLayout()
        Dim plate = New PlateLayout
        plate.DrawLayout(LayoutPic, False)
    End Sub

    Private Sub LayoutPic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayoutPic.Click
    End Sub
    ''' <summary>
    ''' Moves rect in place (ByRef), so the caller's outline moves too, when an edge lies within
    ''' Snap_dist of the target plate's matching edge. It then returns a left-button event at the
    ''' point the cursor would occupy if it held the snapped rect at the same grab offset. The e
    ''' argument is not read.
    ''' </summary>
    Private Function Snap_checking(ByRef rect As Rectangle, ByVal e As System.Windows.Forms.MouseEventArgs) As Windows.Forms.MouseEventArgs
        Dim ProjectVSDataTmp As New GraphicsData

        ' Tolerance in pixels. The tests are strict, so an edge exactly 10 pixels away does not
        ' snap.
        Dim Snap_dist As Integer = 10
        Dim SnapTo_left As Integer = CInt(GraphicsData.LayoutTank.Row(CommonAtt.LayoutRow_SnapTo).PlateArr(CommonAtt.LayoutPlate_SnapTo).PlateRect.Left)
        Dim SnapTo_bot As Integer = CInt(GraphicsData.LayoutTank.Row(CommonAtt.LayoutRow_SnapTo).PlateArr(CommonAtt.LayoutPlate_SnapTo).PlateRect.Bottom)
        Dim SnapTo_right As Integer = CInt(GraphicsData.LayoutTank.Row(CommonAtt.LayoutRow_SnapTo).PlateArr(CommonAtt.LayoutPlate_SnapTo).PlateRect.Right)
        Dim SnapTo_top As Integer = CInt(GraphicsData.LayoutTank.Row(CommonAtt.LayoutRow_SnapTo).PlateArr(CommonAtt.LayoutPlate_SnapTo).PlateRect.Top)
        Dim snap As Windows.Forms.MouseEventArgs

        If CommonAtt.Snap = True Then
            ' With SnapTo_left, the rect's left edge is tried first and aligned with the target's
            ' left. Only if that fails is the rect's right edge tried, which places the rect just
            ' left of the target. Example: target left 200, width 50. X 195 snaps to 200. X 145
            ' fails the first test, its right edge 195 passes, and X becomes 150.
            If CommonAtt.Snap_left_sides = True Then
                If CommonAtt.SnapTo_left = True Then
                    If rect.X > SnapTo_left - Snap_dist And rect.X < SnapTo_left + Snap_dist Then
                        rect.X = SnapTo_left
                    Else
                        If rect.X + rect.Width > SnapTo_left - Snap_dist And rect.X + rect.Width < SnapTo_left + Snap_dist Then
                            rect.X = SnapTo_left - rect.Width
                        End If
                    End If
                Else
                    ' Snapping to the target's right edge tries the opposite order: right edges
                    ' are aligned first, then the rect's left edge is placed on the target's right
                    ' so it sits beside it.
                    If rect.X + rect.Width > SnapTo_right - Snap_dist And rect.X + rect.Width < SnapTo_right + Snap_dist Then
                        rect.X = SnapTo_right - rect.Width
                    Else
                        If rect.X > SnapTo_right - Snap_dist And rect.X < SnapTo_right + Snap_dist Then
                            rect.X = SnapTo_right
                        End If
                    End If
                End If
            End If
            ' Vertical snapping runs on its own, after horizontal, so a rect can snap on both axes
            ' in one call.
            If CommonAtt.Snap_top_sides = True Then
                If CommonAtt.SnapTo_top = True Then
                    If rect.Y > SnapTo_top - Snap_dist And rect.Y < SnapTo_top + Snap_dist Then
                        rect.Y = SnapTo_top
                    Else
                        If rect.Y + rect.Height > SnapTo_top - Snap_dist And rect.Y + rect.Height < SnapTo_top + Snap_dist Then
                            rect.Y = SnapTo_top - rect.Height
                        End If
                    End If
                Else
                    ' For the bottom edge, the rect's top is tried first, placing it just below
                    ' the target; only if that fails are the bottom edges aligned.
                    If rect.Y > SnapTo_bot - Snap_dist And rect.Y < SnapTo_bot + Snap_dist Then
                        rect.Y = SnapTo_bot
                    Else
                        If rect.Y + rect.Height > SnapTo_bot - Snap_dist And rect.Y + rect.Height < SnapTo_bot + Snap_dist Then
                            rect.Y = SnapTo_bot - rect.Height
                        End If
                    End If
                End If
            End If
        End If

        ' Callers set rect.X to e.X - CursorDiffX, so with Snap off or no edge in range the
        ' returned point equals the original mouse point. Example: e.X 300, CursorDiffX 20 gives
        ' rect.X 280, which is returned as 300.
        snap = New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 0, rect.X + CommonAtt.CursorDiffX, rect.Y + CommonAtt.CursorDiffY, 0)

        Return snap

    End Function

    ''' <summary>
    ''' Refreshes hover state, draws drag previews for the left button, pans for the right button,
    ''' and redraws the status text and overlays on every move.
    ''' </summary>
    Private Sub LayoutPic_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LayoutPic.MouseMove
        ' Without a pressed button, the pointer position is passed to the row/plate search on
        ' every move.
        If e.Button = Windows.Forms.MouseButtons.None Then
            Dim searchrowplate As New SearchRowPlate
            searchrowplate.SearchRowPlateLayout(e, False)
        End If

        If SnapTo_button_pressed = False Then
            ' LayoutRow and LayoutPlate are 1-based; these indices address TankData.Tank.Row and
            ' Plates.
            Dim RowIndex As Integer = CommonAtt.LayoutRow - 1
            Dim PlateIndex As Integer = CommonAtt.LayoutPlate - 1
            CommonAtt.LayoutMouse = e
            Dim TempMouseArg = e
            Dim layoutPlate As New PlateLayout
            Dim rect As New Rectangle
            ' MouseOver runs while ScrollOffsetX/Y hold the layout scrollbar values. The general
            ' offsets are restored straight after, so other views keep their own scroll position.
            Dim TempSX As Double = CommonAtt.ScrollOffsetX
            Dim TempSY As Double = CommonAtt.ScrollOffsetY

            CommonAtt.ScrollOffsetX = CommonAtt.LayoutHScrollBarValue
            CommonAtt.ScrollOffsetY = CommonAtt.LayoutVScrollBarValue

            If e.Button = 0 Then
                layoutPlate.MouseOver(TempMouseArg)
            End If

            CommonAtt.ScrollOffsetX = TempSX
            CommonAtt.ScrollOffsetY = TempSY


            'I could not see the text when the drag happens. So I disable MouseMove
            If e.Button = Windows.Forms.MouseButtons.Left Then
                If CommonAtt.CustomisePlateText = True Then
                    Exit Sub
                End If
                Try
                    ' ShowReference is True only when the last left press hit a plate row
                    ' (LayoutRow not negative), so pressing empty space draws no preview.
                    If CommonAtt.ShowReference = True Then
                        ' Outlines are drawn straight onto the control and erased by copying back
                        ' from LAYOUTBMP. They do not last past the next paint of the picture.
                        Dim g As Graphics = LayoutPic.CreateGraphics
                        Dim RowCount As Integer = TankData.Tank.Row.Length
                        Dim PlateX As Integer
                        Dim LastPlate As Integer
                        Dim Row As Integer
                        Dim Plate As Integer
                        ' Offset from the press point in layout units. Example: 60 pixels right at
                        ' LayoutScale 0.1 gives 600. The result is published in LayoutDiffX/Y for
                        ' other code to read.
                        Dim DiffX As Double = (e.X - CommonAtt.ReferenceLayoutX) / CommonAtt.LayoutScale
                        Dim DiffY As Double = (e.Y - CommonAtt.ReferenceLayoutY) / CommonAtt.LayoutScale
                        Dim RectPlateLength As Double
                        Dim RectPlateWidth As Double
                        Dim WidthOffset As Integer = CInt(0.005 * LayoutPic.Width)
                        Dim HeightOffset As Integer = CInt(0.005 * LayoutPic.Height)
                        Dim Count As Integer
                        CommonAtt.LayoutDiffX = DiffX
                        CommonAtt.LayoutDiffY = DiffY

                        ' Chooses which plates move: 0 moves the selected plate, 1 moves all rows
                        ' up to and including the selected row, 2 moves the selected row through
                        ' the last row, and 3 moves only the selected row.
                        Select Case CommonAtt.Select_Plate_Move_Method
                            Case 0
                                Try
                                    ' Restores only the area under the previous outline from
                                    ' LAYOUTBMP. On the first move no previous rect may exist, so
                                    ' the error is discarded.
                                    g.DrawImage(CommonAtt.LAYOUTBMP, CommonAtt.PrevLayoutRect(0), CommonAtt.PrevLayoutRect(0), GraphicsUnit.Pixel)
                                Catch ex As Exception

                                End Try
                                ReDim CommonAtt.PrevLayoutRect(0)
                                RectPlateLength = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateLength * CommonAtt.LayoutScale
                                RectPlateWidth = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth * CommonAtt.LayoutScale
                                ' An "H" plate lies with its length along X; any other orientation
                                ' swaps the sides.
                                If TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateOrientation = "H" Then
                                    rect.Width = CInt(RectPlateLength)
                                    rect.Height = CInt(RectPlateWidth)
                                Else
                                    rect.Width = CInt(RectPlateWidth)
                                    rect.Height = CInt(RectPlateLength)
                                End If
                                ' CursorDiffX/Y hold the offset from the plate's corner to the
                                ' grab point, so the outline keeps the same relation to the
                                ' cursor.
                                rect.X = e.X - CommonAtt.CursorDiffX
                                rect.Y = e.Y - CommonAtt.CursorDiffY
                                ' The offsets are taken again from the snapped point, so
                                ' LayoutDiffX/Y describe the snapped move rather than the raw
                                ' pointer.
                                TempMouseArg = Snap_checking(rect, e)
                                DiffX = (TempMouseArg.X - CommonAtt.ReferenceLayoutX) / CommonAtt.LayoutScale
                                DiffY = (TempMouseArg.Y - CommonAtt.ReferenceLayoutY) / CommonAtt.LayoutScale
                                CommonAtt.LayoutDiffX = DiffX
                                CommonAtt.LayoutDiffY = DiffY
                                g.DrawRectangle(Pens.Red, rect)
                                ' The saved rect grows by 5 and moves back by 2 so the next
                                ' restore also covers the pen's pixels. Example: a 100x40 rect at
                                ' (10,10) is saved as 105x45 at (8,8).
                                rect.Width = rect.Width + 5
                                rect.Height = rect.Height + 5
                                rect.X = rect.X - 2
                                rect.Y = rect.Y - 2
                                CommonAtt.PrevLayoutRect(0) = rect

                            Case 1
                                Count = 0
                                ' Many outlines move together, so the whole bitmap is repainted
                                ' rather than one saved area.
                                g.DrawImage(CommonAtt.LAYOUTBMP, 0, 0, CommonAtt.LAYOUTBMP.Width, CommonAtt.LAYOUTBMP.Height)
                                For Row = 0 To RowIndex
                                    Try
                                        ' Reading Plates.Length can throw for a row; that row is
                                        ' then treated as having one plate.
                                        LastPlate = TankData.Tank.Row(Row).Plates.Length - 1
                                    Catch ex As Exception
                                        LastPlate = 0
                                    End Try
                                    For Plate = 0 To LastPlate
                                        Count = Count + 1
                                    Next
                                Next
                                Count = 0
                                For Row = 0 To RowIndex
                                    Try
                                        LastPlate = TankData.Tank.Row(Row).Plates.Length - 1
                                    Catch ex As Exception
                                        LastPlate = 0
                                    End Try
                                    For Plate = 0 To LastPlate
                                        Try
                                            ' CursorDiffX_loop/CursorDiffY_loop are read in the
                                            ' same row-then-plate order through the running Count.
                                            ' If an index is missing, the outline is placed at 0,0
                                            ' and Count does not advance.
                                            rect.X = e.X - CommonAtt.CursorDiffX_loop(Count)
                                            rect.Y = e.Y - CommonAtt.CursorDiffY_loop(Count)
                                            Count = Count + 1
                                        Catch ex As Exception
                                            rect.X = 0
                                            rect.Y = 0
                                        End Try
                                        RectPlateLength = TankData.Tank.Row(Row).Plates(Plate).PlateLength * CommonAtt.LayoutScale
                                        RectPlateWidth = TankData.Tank.Row(Row).Plates(Plate).PlateWidth * CommonAtt.LayoutScale
                                        If TankData.Tank.Row(Row).Plates(Plate).PlateOrientation = "H" Then
                                            rect.Width = CInt(RectPlateLength)
                                            rect.Height = CInt(RectPlateWidth)
                                        Else
                                            rect.Width = CInt(RectPlateWidth)
                                            rect.Height = CInt(RectPlateLength)
                                        End If
                                        g.DrawRectangle(Pens.Red, rect)
                                    Next
                                Next
                            Case 2
                                Count = 0
                                g.DrawImage(CommonAtt.LAYOUTBMP, 0, 0, CommonAtt.LAYOUTBMP.Width, CommonAtt.LAYOUTBMP.Height)
                                ' Same walk as case 1, but from the selected row through the last
                                ' row, so Count starts at zero at the selected row.
                                For Row = RowIndex To TankData.Tank.Row.Length - 1
                                    Try
                                        LastPlate = TankData.Tank.Row(Row).Plates.Length - 1
                                    Catch ex As Exception
                                        LastPlate = 0
                                    End Try
                                    For Plate = 0 To LastPlate
                                        Count = Count + 1
                                    Next
                                Next
                                Count = 0
                                For Row = RowIndex To TankData.Tank.Row.Length - 1
                                    Try
                                        LastPlate = TankData.Tank.Row(Row).Plates.Length - 1
                                    Catch ex As Exception
                                        LastPlate = 0
                                    End Try
                                    For Plate = 0 To LastPlate
                                        Try
                                            rect.X = e.X - CommonAtt.CursorDiffX_loop(Count)
                                            rect.Y = e.Y - CommonAtt.CursorDiffY_loop(Count)
                                            Count = Count + 1
                                        Catch ex As Exception
                                            rect.X = 0
                                            rect.Y = 0
                                        End Try
                                        RectPlateLength = TankData.Tank.Row(Row).Plates(Plate).PlateLength * CommonAtt.LayoutScale
                                        RectPlateWidth = TankData.Tank.Row(Row).Plates(Plate).PlateWidth * CommonAtt.LayoutScale
                                        If TankData.Tank.Row(Row).Plates(Plate).PlateOrientation = "H" Then
                                            rect.Width = CInt(RectPlateLength)
                                            rect.Height = CInt(RectPlateWidth)
                                        Else
                                            rect.Width = CInt(RectPlateWidth)
                                            rect.Height = CInt(RectPlateLength)
                                        End If
                                        g.DrawRectangle(Pens.Red, rect)
                                    Next
                                Next
                            Case 3


                                Count = 0
                                g.DrawImage(CommonAtt.LAYOUTBMP, 0, 0, CommonAtt.LAYOUTBMP.Width, CommonAtt.LAYOUTBMP.Height)
                                Try
                                    ' Only the selected row is drawn. The size is computed in its
                                    ' own Try, so if a plate cannot be read its outline keeps the
                                    ' previous plate's size.
                                    LastPlate = TankData.Tank.Row(RowIndex).Plates.Length - 1
                                Catch ex As Exception
                                    LastPlate = 0
                                End Try
                                For Plate = 0 To LastPlate
                                    Try
                                        rect.X = e.X - CommonAtt.CursorDiffX_loop(Count)
                                        rect.Y = e.Y - CommonAtt.CursorDiffY_loop(Count)
                                        Count = Count + 1
                                    Catch ex As Exception
                                        rect.X = 0
                                        rect.Y = 0
                                    End Try
                                    Try
                                        RectPlateLength = TankData.Tank.Row(RowIndex).Plates(Plate).PlateLength * CommonAtt.LayoutScale
                                        RectPlateWidth = TankData.Tank.Row(RowIndex).Plates(Plate).PlateWidth * CommonAtt.LayoutScale
                                        If TankData.Tank.Row(RowIndex).Plates(Plate).PlateOrientation = "H" Then
                                            rect.Width = CInt(RectPlateLength)
                                            rect.Height = CInt(RectPlateWidth)
                                        Else
                                            rect.Width = CInt(RectPlateWidth)
                                            rect.Height = CInt(RectPlateLength)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    g.DrawRectangle(Pens.Red, rect)
                                Next

                        End Select
                        ' Any exception above skips this Dispose, because the outer Catch discards
                        ' it.
                        g.Dispose()
                    End If
                Catch

                End Try
            End If


            ' Right-button drag pans by adding the movement since the last event to the layout
            ' scroll offset. Example: PrevAllTankX 100 and e.X 112 add 12, and 112 becomes the new
            ' previous value.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Try
                    CommonAtt.LayoutScrollOffsetX += e.X - PrevAllTankX
                    CommonAtt.LayoutScrollOffsetY += e.Y - PrevAllTankY
                    PrevAllTankX = e.X
                    PrevAllTankY = e.Y
                    layoutPlate.DrawMovePath(LayoutPic, e.X - CommonAtt.ReferenceLayoutX, e.Y - CommonAtt.ReferenceLayoutY)
                    ' Shows the pan state in Label130 while dragging.
                    Label130.Text = "Common.CommonAtt.LayoutScrollOffsetX: " & CommonAtt.LayoutScrollOffsetX & vbCrLf & "Common.CommonAtt.PreviousLayoutHScrollBarValue: " & CommonAtt.PreviousLayoutHScrollBarValue
                Catch ex As Exception

                End Try

            End If
            ' The status bar reports the pointer's distance from the last press point in layout
            ' units, rounded to CommonAtt.dp places and formatted by Measure_Display with the unit
            ' text.
            StatusBar1.Panels(0).Text = "From plate reference, X:" & Measure_Display(Math.Round((e.X - CommonAtt.ReferenceLayoutX) / (CommonAtt.LayoutScale), CommonAtt.dp)) & CommonAtt.UnitTxt & ", Y:" & Measure_Display(Math.Round((e.Y - CommonAtt.ReferenceLayoutY) / CommonAtt.LayoutScale, CommonAtt.dp)) & CommonAtt.UnitTxt
            ' The centre cross and snap lines are drawn straight onto the control, so they are
            ' redrawn after each move to stay visible above the outlines.
            Dim g_ As Graphics = LayoutPic.CreateGraphics
            Dim centreX As Integer
            Dim centreY As Integer
            If ShowCentreAxis Then
                centreX = CInt(LayoutPic.Width / 2)
                centreY = CInt(LayoutPic.Height / 2)
                g_.DrawLine(CentrePen, 0, centreY, LayoutPic.Width, centreY)
                g_.DrawLine(CentrePen, centreX, 0, centreX, LayoutPic.Height)
            End If

            Call Snapto_drawing(g_)

            g_.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Draws green guide lines through the snap target's chosen horizontal and vertical edges, read
    ''' from the same plate as in Snap_checking. When a side flag is off, its coordinate stays 0 and
    ''' that line lies along the picture's edge. If the target indices cannot be read, the outer Try
    ''' discards the error and nothing is drawn.
    ''' </summary>
    Public Sub Snapto_drawing(ByVal g As Graphics)
        Dim x_coor As Integer
        Dim y_coor As Integer
        If CommonAtt.Snap = True Then
            Try
                Dim ProjectVSDataTmp As New GraphicsData
                If CommonAtt.Snap_top_sides = True Then
                    If CommonAtt.SnapTo_top = True Then
                        y_coor = CInt(GraphicsData.LayoutTank.Row(CommonAtt.LayoutRow_SnapTo).PlateArr(CommonAtt.LayoutPlate_SnapTo).PlateRect.Top)
                    Else
                        y_coor = CInt(GraphicsData.LayoutTank.Row(CommonAtt.LayoutRow_SnapTo).PlateArr(CommonAtt.LayoutPlate_SnapTo).PlateRect.Bottom)
                    End If
                End If
                If CommonAtt.Snap_left_sides = True Then
                    If CommonAtt.SnapTo_left = True Then
                        x_coor = CInt(GraphicsData.LayoutTank.Row(CommonAtt.LayoutRow_SnapTo).PlateArr(CommonAtt.LayoutPlate_SnapTo).PlateRect.Left)
                    Else
                        x_coor = CInt(GraphicsData.LayoutTank.Row(CommonAtt.LayoutRow_SnapTo).PlateArr(CommonAtt.LayoutPlate_SnapTo).PlateRect.Right)
                    End If
                End If
                Try
                    g.DrawLine(Pens.Green, 0, y_coor, LayoutPic.Width, y_coor)
                Catch ex As Exception

                End Try
                Try
                    g.DrawLine(Pens.Green, x_coor, 0, x_coor, LayoutPic.Height)
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Starts an interaction. The press point becomes the reference for every offset MouseMove
    ''' computes, and it resets the pan tracker and the published diffs.
    ''' </summary>
    Private Sub LayoutPic_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LayoutPic.MouseDown
        If SnapTo_button_pressed = False Then
            CommonAtt.LayoutDiffX = 0.0
            CommonAtt.LayoutDiffY = 0.0
            CommonAtt.ReferenceLayoutX = e.X
            CommonAtt.ReferenceLayoutY = e.Y
            PrevAllTankX = e.X
            PrevAllTankY = e.Y
            Dim plate As New PlateLayout
            ' The scale is set from TotalMaxLength before hit-testing, so MouseDown and the
            ' following moves share one LayoutScale.
            plate.SetScale(LayoutPic, CommonAtt.TotalMaxLength)

            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' Confines the pointer to LayoutPic during a left drag.
                ' ShowLayoutPicPlateSnapToSelector releases it by assigning an empty Rectangle.
                Cursor.Clip = LayoutPic.RectangleToScreen(LayoutPic.ClientRectangle)

                Dim plate1 = New PlateLayout
                plate1.MouseDown(e, LayoutPic)

                ' A negative LayoutRow after PlateLayout.MouseDown means no plate was hit, which
                ' turns off the drag preview in MouseMove.
                If CommonAtt.LayoutRow < 0 Then
                    CommonAtt.ShowReference = False
                Else
                    CommonAtt.ShowReference = True
                End If

                ' The status bar reflects the new selection, whether or not a plate was hit.
                Call SetRowPlateTextStatusBar(CommonAtt.LayoutRow, CommonAtt.LayoutPlate)
            End If
            Dim g_ As Graphics = LayoutPic.CreateGraphics
            Dim centreX As Integer
            Dim centreY As Integer
            If ShowCentreAxis Then
                centreX = CInt(LayoutPic.Width / 2)
                centreY = CInt(LayoutPic.Height / 2)
                g_.DrawLine(CentrePen, 0, centreY, LayoutPic.Width, centreY)
                g_.DrawLine(CentrePen, centreX, 0, centreX, LayoutPic.Height)
            End If
            Call Snapto_drawing(g_)
            g_.Dispose()
            ' Records the scale used for this press in LayoutScalePrevious.
            CommonAtt.LayoutScalePrevious = CommonAtt.LayoutScale
        End If
    End Sub
    ''' <summary>
    ''' Runs the row/plate search at e and makes that plate the snap target (0-based), then opens
    ''' the SnapTo dialog at the click. If the dialog does not return OK, the previous selection and
    ''' snap target are restored. In either case the clip is released and snap-select mode ends.
    ''' </summary>
    Public Sub ShowLayoutPicPlateSnapToSelector(ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            Dim RowTemp As Integer = CommonAtt.LayoutRow
            Dim PlateTemp As Integer = CommonAtt.LayoutPlate
            Dim RowSnapTemp As Integer = CommonAtt.LayoutRow_SnapTo
            Dim PlateSnapTemp As Integer = CommonAtt.LayoutPlate_SnapTo

            Dim SearchRowPlate = New SearchRowPlate
            SearchRowPlate.SearchRowPlateLayout(e, False)
            CommonAtt.LayoutRow_SnapTo = CommonAtt.LayoutRow - 1
            CommonAtt.LayoutPlate_SnapTo = CommonAtt.LayoutPlate - 1
            Label130.Text = "Row snap = " & CommonAtt.LayoutRow_SnapTo + 1 & "    Plate snap = " & CommonAtt.LayoutPlate_SnapTo + 1
            Dim snapto As New SnapTo
            ' The dialog is enlarged by 20% along the plate's long side: wider for "H" plates,
            ' taller otherwise.
            If TankData.Tank.Row(CommonAtt.LayoutRow - 1).Plates(CommonAtt.LayoutPlate - 1).PlateOrientation.ToUpper = "H" Then
                snapto.Width = CInt(snapto.Width * 1.2)
            Else
                snapto.Height = CInt(snapto.Height * 1.2)
            End If
            ' Places the dialog at the click point, offset by the form's and picture's positions.
            snapto.Left = Me.Left + LayoutPic.Left + e.X
            snapto.Top = Me.Top + LayoutPic.Top + e.Y
            ' Keeps the dialog inside the form's right and bottom edges. Example: form right at
            ' 1200, dialog width 300, wanted left 1000, so left becomes 900.
            If snapto.Left + snapto.Width > Me.Left + Me.Width Then
                snapto.Left = Me.Left + Me.Width - snapto.Width
            End If
            If snapto.Top + snapto.Height > Me.Top + Me.Height Then
                snapto.Top = Me.Top + Me.Height - snapto.Height
            End If
            snapto.Label1.ForeColor = Panel23.BackColor
            snapto.Label1.BackColor = Panel17.BackColor
            snapto.Label1.Text = CommonAtt.LayoutRow & " / " & CommonAtt.LayoutPlate
            ' Button64 stays disabled while the modal dialog is open and is enabled again
            ' afterwards.
            Button64.Enabled = False
            snapto.Icon = Icon
            If snapto.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                CommonAtt.LayoutRow_SnapTo = RowSnapTemp
                CommonAtt.LayoutPlate_SnapTo = PlateSnapTemp
                CommonAtt.LayoutRow = RowTemp
                CommonAtt.LayoutPlate = PlateTemp
            End If
            Button64.Enabled = True
            DrawLayoutZoom()
            Cursor.Clip = New Rectangle()
        Catch ex As Exception
            Cursor.Clip = New Rectangle()
        End Try
        ' These run even after an exception, so the button text and the SnapTo_button_pressed flag
        ' always return to normal and the mouse handlers work again.
        Button64.Text = "Click here to Activate Snap Function"
        Button64.Enabled = True
        SnapTo_button_pressed = False
    End Sub


End Class
