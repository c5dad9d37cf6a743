' Handles the tank layout view, the patch plate list and several plate display toggles of the main
' form. A mouse release on LayoutPic does one of three things: it moves plates by the drag
' distances stored in Common.CommonAtt, opens the custom plate text dialog, or applies the stored
' layout scroll offsets. Before PlateLayout.DrawLayout redraws, each of these paths copies
' LayoutH/VScrollBarValue into ScrollOffsetX/Y and zeroes PrevAllTankX/Y. The patch list in
' DataGrid2 is rebuilt by Patch.CreateList, and cell values go back through Patch.MakeChange one
' cell change later. Menu and check box handlers flip shared flags, keep paired menu items in step
' and redraw either the annular plate or the current plate, while a cleared FULL_VERSION lays
' Panel44 over the form with a read-only notice.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Drawing.Printing

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True while the patch list (DataGrid2) covers the plate view.
    ''' </summary>
    Private ShowPatchList As Boolean
    ''' <summary>
    ''' Patch list cell entered last and its value then, committed when the next cell is entered.
    ''' </summary>
    Private prevRow, prevCol As Integer
    Private prevVal As String
    ''' <summary>
    ''' Counts DataGrid2 TabStopChanged events; the running total is shown in the first status bar
    ''' panel.
    ''' </summary>
    Private count As Integer
    ''' <summary>
    ''' Set to the event arguments by the right-button path of LayoutPic_MouseUp.
    ''' </summary>
    Private LayoutPrevMouseScrollPos As MouseEventArgs
    ''' <summary>
    ''' True while the patch rotation dialog (PatchRot) is open.
    ''' </summary>
    Public ChangingPatch As Boolean

    ''' <summary>
    ''' Ends a mouse action on the layout picture. Middle release or active snap mode opens the snap
    ''' selector, left release applies a move or a text edit, and right release applies the stored
    ''' layout scroll offsets.
    ''' </summary>
    Private Sub LayoutPic_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LayoutPic.MouseUp
        ' Scroll offsets as they were on entry; the non-left branch puts them back at the end so
        ' its temporary values last only for the redraw.
        Dim OffsetX, OffsetY As Double

        ' This exits before the cursor clip is cleared and before any state is reset, so snap
        ' selection leaves the rest of the layout state as it was.
        If e.Button = Windows.Forms.MouseButtons.Middle Or SnapTo_button_pressed Then
            ShowLayoutPicPlateSnapToSelector(e)
            Exit Sub
        End If

        ' A right release also ends snap mode and re-arms the snap button, then falls through to
        ' the right-button branch below.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Button64.Text = "Click here to Activate Snap Function"
            Button64.Enabled = True
            SnapTo_button_pressed = False
        End If

        OffsetX = Common.CommonAtt.ScrollOffsetX
        OffsetY = Common.CommonAtt.ScrollOffsetY

        If e.Button = Windows.Forms.MouseButtons.Left Then


            '  Separated code into two parts for readability.
            If Common.CommonAtt.CustomisePlateText = True Then
                ' Errors in the custom text path are swallowed, so a failed draw or dialog leaves
                ' the layout as last drawn.
                Try
                    Dim row, plate As Integer
                    ' LayoutRow and LayoutPlate are 1-based; for example LayoutRow 3 and
                    ' LayoutPlate 2 give row 2 and plate 1 here, and RowPlateToNumber is called
                    ' with 3 and 2 again.
                    row = Common.CommonAtt.LayoutRow - 1
                    plate = Common.CommonAtt.LayoutPlate - 1
                    Common.CommonAtt.CustomisePlate_Curent_Count = RowPlateNumberingClass.RowPlateToNumber(row + 1, plate + 1)

                    Dim TempLayout As New PlateLayout
                    ' Same preparation as before every layout redraw in this file: scroll offsets
                    ' are taken from the scroll bar values and PrevAllTankX/Y are zeroed.
                    Common.CommonAtt.ScrollOffsetX = Common.CommonAtt.LayoutHScrollBarValue
                    Common.CommonAtt.ScrollOffsetY = Common.CommonAtt.LayoutVScrollBarValue
                    PrevAllTankX = 0
                    PrevAllTankY = 0

                    ' The layout is redrawn and refreshed before ChangeCustomTextDialog opens, so
                    ' the picture behind the dialog shows the current offsets.
                    TempLayout.DrawLayout(LayoutPic, False)

                    '  Force a repaint.
                    LayoutPic.Refresh()
                    ChangeCustomTextDialog(row, plate)
                    '  Clear the clipping region

                    Cursor.Clip = New Rectangle()
                Catch ex As Exception
                End Try
            Else

                ' Drag distances recorded in Common.CommonAtt; the plates chosen by the move
                ' method each get these added to their offsets.
                Dim LayoutDiffX, LayoutDiffY As Double
                LayoutDiffX = Common.CommonAtt.LayoutDiffX
                LayoutDiffY = Common.CommonAtt.LayoutDiffY
                Dim row, plate, moveMethod As Integer
                row = Common.CommonAtt.LayoutRow - 1
                plate = Common.CommonAtt.LayoutPlate - 1
                Dim passes As Integer


                Try
                    ' Select_Plate_Move_Method picks which plates move: 0 only the selected plate,
                    ' 1 every row up to and including it, 2 every row from it onwards, 3 its own
                    ' row.
                    moveMethod = Common.CommonAtt.Select_Plate_Move_Method

                    Select Case moveMethod
                        Case 0  '  Just the Selected plate"
                            With TankData.Tank.Row(row).Plates(plate)
                                ' Convert.ToInt32 rounds halves to the nearest even number, so a
                                ' drag of 2.5 adds 2 and 3.5 adds 4.
                                .OffsetX += Convert.ToInt32(LayoutDiffX)
                                .OffsetY += Convert.ToInt32(LayoutDiffY)
                            End With

                        Case 1   ' All Rows up to & including"
                            Dim r, p As Integer
                            ' Rows 0 through row inclusive; with LayoutRow 3, rows 0, 1 and 2 all
                            ' shift.
                            For r = 0 To row
                                Try
                                    ' If reading the plate count fails, passes becomes 0 and the
                                    ' loop still tries plate 0 inside its own Try.
                                    passes = TankData.Tank.Row(r).Plates.Length - 1
                                Catch ex As Exception
                                    passes = 0
                                End Try

                                For p = 0 To passes
                                    Try
                                        With TankData.Tank.Row(r).Plates(p)
                                            .OffsetX += Convert.ToInt32(LayoutDiffX)
                                            .OffsetY += Convert.ToInt32(LayoutDiffY)
                                        End With
                                    Catch ex As Exception
                                    End Try
                                Next
                            Next

                        Case 2  '  All Rows from selected plate onwards"
                            Dim r, p As Integer
                            ' Starts at the selected row and covers the rows after it; each access
                            ' is wrapped in Try, so a row without plates is passed over.
                            For r = row To TankData.Tank.Row.Length
                                Try
                                    passes = TankData.Tank.Row(r).Plates.Length - 1
                                Catch ex As Exception
                                    passes = 0
                                End Try

                                For p = 0 To passes
                                    Try
                                        With TankData.Tank.Row(r).Plates(p)
                                            .OffsetX += Convert.ToInt32(LayoutDiffX)
                                            .OffsetY += Convert.ToInt32(LayoutDiffY)
                                        End With
                                    Catch ex As Exception
                                    End Try
                                Next
                            Next

                        Case 3  ' "Only Current Row"
                            Try
                                ' Only the selected row moves; the same fallback to plate 0
                                ' applies if its plate count can't be read.
                                passes = TankData.Tank.Row(row).Plates.Length - 1
                            Catch ex As Exception
                                passes = 0
                            End Try
                            Dim p As Integer
                            For p = 0 To passes
                                Try
                                    With TankData.Tank.Row(row).Plates(p)
                                        .OffsetX += Convert.ToInt32(LayoutDiffX)
                                        .OffsetY += Convert.ToInt32(LayoutDiffY)
                                    End With
                                Catch ex As Exception
                                End Try
                            Next
                    End Select

                    ' The layout is redrawn with the shifted offsets, using the same scroll offset
                    ' and PrevAllTank preparation as the text path.
                    Dim TempLayout1 As New PlateLayout
                    Common.CommonAtt.ScrollOffsetX = Common.CommonAtt.LayoutHScrollBarValue
                    Common.CommonAtt.ScrollOffsetY = Common.CommonAtt.LayoutVScrollBarValue
                    PrevAllTankX = 0
                    PrevAllTankY = 0
                    TempLayout1.DrawLayout(LayoutPic, False)

                Catch ex As Exception
                End Try

                ' The reference display is turned off and the cursor clip released after the move,
                ' whether or not the redraw succeeded.
                Common.CommonAtt.ShowReference = False
                Cursor.Clip = New Rectangle()
                Exit Sub
            End If

        Else

            If e.Button = Windows.Forms.MouseButtons.Right Then

                Dim MousePOSX As Double
                Dim MousePOSY As Double
                Dim LayoutData As New GraphicsData
                ' The right button applies the stored layout scroll offsets: they become the
                ' scroll bar values, are shown in the status bar and drive the redraw.
                MousePOSX = Common.CommonAtt.LayoutScrollOffsetX
                MousePOSY = Common.CommonAtt.LayoutScrollOffsetY
                Common.CommonAtt.LayoutHScrollBarValue = Common.CommonAtt.LayoutScrollOffsetX
                Common.CommonAtt.LayoutVScrollBarValue = Common.CommonAtt.LayoutScrollOffsetY
                ' The status text rounds each offset to CommonAtt.dp decimals, passes it through
                ' Measure_Display and appends UnitTxt.
                StatusBar1.Panels.Item(2).Text = "From origin, X: " & Measure_Display(((Math.Round(Common.CommonAtt.LayoutHScrollBarValue, Common.CommonAtt.dp)))) & Common.CommonAtt.UnitTxt & ", Y: " & Measure_Display(((Math.Round(Common.CommonAtt.LayoutVScrollBarValue, Common.CommonAtt.dp)))) & Common.CommonAtt.UnitTxt

                Common.CommonAtt.ScrollOffsetX = Common.CommonAtt.LayoutHScrollBarValue
                Common.CommonAtt.ScrollOffsetY = Common.CommonAtt.LayoutVScrollBarValue
                PrevAllTankX = 0
                PrevAllTankY = 0
                DrawLayout()
                LayoutPrevMouseScrollPos = e

            End If

            ' Runs for every non-left release. The current scale is recorded as the previous one,
            ' snap mode ends, and the entry scroll offsets are restored.
            Common.CommonAtt.LayoutScalePrevious = Common.CommonAtt.LayoutScale
            SnapTo_button_pressed = False
            Common.CommonAtt.ScrollOffsetX = OffsetX
            Common.CommonAtt.ScrollOffsetY = OffsetY
            ' The rectangle and cursor difference arrays are replaced by new one-element arrays,
            ' discarding what they held.
            Common.CommonAtt.PrevLayoutRect = New Rectangle(0) {}
            Common.CommonAtt.CursorDiffX_loop = New Int32(0) {}
            Common.CommonAtt.CursorDiffY_loop = New Int32(0) {}


            Cursor.Clip = New Rectangle()
        End If

    End Sub

    ''' <summary>
    ''' Wipes every modified plate position after a Yes/No prompt whose default is No, then redraws
    ''' the layout.
    ''' </summary>
    Private Sub Button42_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button42.Click
        Cursor.Current = Cursors.WaitCursor
        If MessageBox.Show("Proceding will clear all modified plate positions", "Clear Positions", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
            Dim TempLayout As New PlateLayout
            TempLayout.ResetPlatePositions()
            TempLayout.DrawLayout(LayoutPic, False)
        End If
        Cursor.Current = Nothing
    End Sub

    ''' <summary>
    ''' The zoom trackbar redraws through DrawLayoutZoom on each scroll step.
    ''' </summary>
    Private Sub TrackBar18_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar18.Scroll
        DrawLayoutZoom()
    End Sub

    ''' <summary>
    ''' Redraws the layout at the scale set from TotalMaxLength, then restores Scale and
    ''' ScrollOffsetX/Y so other views keep their values. The centre axis and snap marks are drawn
    ''' straight onto the control afterwards.
    ''' </summary>
    Private Sub DrawLayoutZoom()
        Dim TempLayout As New PlateLayout
        Dim LayoutData As New GraphicsData
        Dim scaleValue As Double
        Dim OffsetX, OffsetY As Double
        scaleValue = Common.CommonAtt.Scale
        OffsetX = Common.CommonAtt.ScrollOffsetX
        OffsetY = Common.CommonAtt.ScrollOffsetY

        Dim Fill As New FillGraphicData

        ' SetScale must run before the fill and the draw, because both use the scale it sets for
        ' LayoutPic.
        TempLayout.SetScale(LayoutPic, Common.CommonAtt.TotalMaxLength)
        Fill.FillControl(LayoutPic, True, True, False)
        If Common.CommonAtt.PreviousLayoutHScrollBarValue <> 0 Then Common.CommonAtt.ScrollOffsetX = Common.CommonAtt.PreviousLayoutHScrollBarValue / Common.CommonAtt.LayoutScale
        If Common.CommonAtt.PreviousLayoutVScrollBarValue <> 0 Then Common.CommonAtt.ScrollOffsetY = Common.CommonAtt.PreviousLayoutVScrollBarValue / Common.CommonAtt.LayoutScale

        Common.CommonAtt.ScrollOffsetX = Common.CommonAtt.LayoutHScrollBarValue
        Common.CommonAtt.ScrollOffsetY = Common.CommonAtt.LayoutVScrollBarValue
        ' Recording the scale here lets later handlers compare against the scale of the last zoom
        ' draw.
        Common.CommonAtt.LayoutScalePrevious = Common.CommonAtt.LayoutScale
        TempLayout.DrawLayout(LayoutPic, False)

        Common.CommonAtt.Scale = scaleValue
        Common.CommonAtt.ScrollOffsetX = OffsetX
        Common.CommonAtt.ScrollOffsetY = OffsetY

        PrevAllTankX = 0
        PrevAllTankY = 0

        Dim g As Graphics
        ' These lines go onto the control surface through CreateGraphics, on top of the layout
        ' drawing, and are not kept in any image.
        g = LayoutPic.CreateGraphics()

        If (ShowCentreAxis = True) Then
            Dim centreX, centreY As Integer
            ' Dividing by 2 gives a Double that is rounded into an Integer; for example a width of
            ' 801 gives 400.5, which rounds to the even 400.
            centreX = LayoutPic.Width / 2
            centreY = LayoutPic.Height / 2
            g.DrawLine(CentrePen, 0, centreY, LayoutPic.Width, centreY)
            g.DrawLine(CentrePen, centreX, 0, centreX, LayoutPic.Height)
        End If
        ' Snap to functions
        Snapto_drawing(g)

        g.Dispose()
    End Sub

    Private Sub Panel3_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel3.Paint
    End Sub

    ''' <summary>
    ''' In a read-only build, every repaint of Panel44 redraws the notice and disables editing
    ''' again.
    ''' </summary>
    Private Sub Panel44_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel44.Paint
        If FULL_VERSION = False Then
            paint_Read_Only()
        End If
    End Sub

    ''' <summary>
    ''' Disables the editing panels and the layout picture, stretches Panel44 over the whole form
    ''' and draws a two-line notice centred on it.
    ''' </summary>
    Private Sub paint_Read_Only()
        Panel3.Enabled = False
        PictureBox10.Enabled = False
        LayoutPic.Enabled = False

        ' Panel44 is sized to the form so it covers every editing control.
        Panel44.Width = Width
        Panel44.Height = Height

        Panel44.Visible = True
        Dim g As Graphics
        g = Panel44.CreateGraphics

        Dim message, message2 As String
        message = "Read-Only version"
        message2 = "Editing features are disabled"

        '  use a 30 point Arial Font
        Dim font1 As Font = New Font("Arial", 30, FontStyle.Regular)
        Dim font2 As Font = New Font("Arial", 20, FontStyle.Regular)

        '  Measure the Size of the String.
        Dim sizef As New SizeF
        Dim sizef2 As New SizeF

        Dim brs As SolidBrush = New SolidBrush(Color.White)
        sizef = g.MeasureString(message, font1, 1000, StringFormat.GenericDefault)
        sizef2 = g.MeasureString(message2, font2, 1000, StringFormat.GenericDefault)
        ' The first line sits one second-line height above the centred second line. For a 600
        ' pixel panel with text heights 46 and 31, it is drawn at y 246 and the second line at y
        ' 284.5.
        g.DrawString(message, font1, brs, (Panel44.Width - sizef.Width) / 2, (Panel44.Height - sizef.Height) / 2 - sizef2.Height)
        g.DrawString(message2, font2, brs, (Panel44.Width - sizef2.Width) / 2, (Panel44.Height - sizef2.Height) / 2)
        Panel44.Update()
        g.Dispose()

        ' All three status panels are cleared so no plate data shows behind the notice.
        StatusBar1.Panels(0).Text = ""
        StatusBar1.Panels(1).Text = ""
        StatusBar1.Panels(2).Text = ""
    End Sub

    ''' <summary>
    ''' Toggles the patch list over the plate view. When showing it, the button text changes and the
    ''' grid is rebuilt from the current patch data first.
    ''' </summary>
    Private Sub Button43_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button43.Click

        If ShowPatchList = False Then
            Dim GetList As New Patch
            Button43.Text = "Show Patch Plate Editor"
            GetList.CreateList()
            ' The grid is sized to cover the vertical scale plus the plate picture in width, and
            ' the horizontal scale plus the plate picture in height.
            DataGrid2.Width = VerScaleBox.Width + PictureBox3.Width
            DataGrid2.Height = HorScaleBox.Height + PictureBox3.Height
            DataGrid2.Visible = True
            ShowPatchList = True
            Panel45.Visible = True
        Else
            DataGrid2.Width = VerScaleBox.Width + PictureBox3.Width
            DataGrid2.Height = HorScaleBox.Height + PictureBox3.Height
            DataGrid2.Visible = False
            ShowPatchList = False
            Panel45.Visible = False
            Button43.Text = "Show Patch List"

        End If
    End Sub

    Private Sub Button44_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button44.Click
        ' PrintPreview is True only while PrintPatchData runs and is cleared right after it
        ' returns.
        Common.CommonAtt.PrintPreview = True
        Dim reportgen As New ReportGenerator
        reportgen.PrintPatchData()
        Common.CommonAtt.PrintPreview = False
    End Sub

    Private Sub RadioButton24_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton24.CheckedChanged
        ' Sets the unit flag and rebuilds the patch list in that unit; errors from the rebuild are
        ' ignored.
        Common.CommonAtt.ToInches = False
        Try
            ReFormatPatchData()
        Catch
        End Try
    End Sub

    Private Sub RadioButton25_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton25.CheckedChanged
        ' Same as the metric button, but it switches the patch list to inches.
        Common.CommonAtt.ToInches = True
        Try
            ReFormatPatchData()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the patch list with the current ToInches setting and resizes the grid to cover the
    ''' plate view again.
    ''' </summary>
    Sub ReFormatPatchData()
        Dim GetList As New Patch
        GetList.CreateList()
        DataGrid2.Width = VerScaleBox.Width + PictureBox3.Width
        DataGrid2.Height = HorScaleBox.Height + PictureBox3.Height

    End Sub

    ''' <summary>
    ''' Resets every layout offset and movement value to 0, opens the layout editor, and draws the
    ''' layout from scratch.
    ''' </summary>
    Private Sub Button45_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button45.Click

        ' Setting Value in code does not raise the Scroll event, so DrawLayoutZoom is not called
        ' here.
        TrackBar18.Value = 8

        Common.CommonAtt.LayoutScrollOffsetX = 0
        Common.CommonAtt.LayoutScrollOffsetY = 0
        Common.CommonAtt.PreviousLayoutHScrollBarValue = 0
        Common.CommonAtt.PreviousLayoutVScrollBarValue = 0
        Common.CommonAtt.LayoutDiffX = 0
        Common.CommonAtt.LayoutDiffY = 0

        Cursor.Current = Cursors.WaitCursor
        Button41.Text = "Close Tank Layout Modification"
        Panel43.Visible = True
        TankLayoutButton = True
        LayoutPic.BringToFront()
        LayoutPic.Visible = True
        Common.CommonAtt.ScrollOffsetX = 0
        Common.CommonAtt.ScrollOffsetY = 0

        Common.CommonAtt.LayoutXMovment = 0
        Common.CommonAtt.LayoutYMovment = 0
        PrevAllTankX = 0
        PrevAllTankY = 0
        Dim TempLayout As New PlateLayout
        ' Passing True asks DrawLayout for the initial drawing, unlike the False used by the other
        ' redraws in this file.
        TempLayout.DrawLayout(LayoutPic, True)
        Cursor.Current = Cursors.Default

        DrawLayout()
        ' A right-button release at 0,0 is simulated to run the right-button path. That path
        ' copies the freshly zeroed layout offsets into the scroll bar values, updates the status
        ' text and redraws; the sender is not used by the handler.
        LayoutPic_MouseUp(UnregisterThisSoftwareToolStripMenuItem, New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Right, 1, 0, 0, 0))
        Common.CommonAtt.LayoutScalePrevious = Common.CommonAtt.LayoutScale
    End Sub

    Private Sub DataGrid2_Navigate(ByVal sender As System.Object, ByVal ne As System.Windows.Forms.NavigateEventArgs) Handles DataGrid2.Navigate

    End Sub

    ''' <summary>
    ''' Writes back the previously entered cell through Patch.MakeChange, then records the new cell
    ''' and its current text for the next change.
    ''' </summary>
    Private Sub DataGrid2_CurrentCellChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrid2.CurrentCellChanged
        Try
            Dim MyGridCell As DataGridCell = DataGrid2.CurrentCell
            Dim temp As Patch
            Dim t As New Patch
            Dim nval As Object

            nval = DataGrid2.Item(MyGridCell.RowNumber, MyGridCell.ColumnNumber)

            ' For an Integer, Nothing equals 0, so a change is passed to MakeChange only when the
            ' recorded row is not 0.
            If prevRow <> Nothing Then
                temp = t
                ' MakeChange receives the row, column and text recorded when the previous cell was
                ' entered.
                temp.MakeChange(prevRow, prevCol, prevVal)
            End If

            prevRow = MyGridCell.RowNumber
            prevCol = MyGridCell.ColumnNumber
            prevVal = nval.ToString

            ' The new cell's grid coordinates appear in the second status panel; Update forces
            ' that panel to paint at once.
            StatusBar1.Panels(1).Text = "Row: " & MyGridCell.RowNumber & ", Col: " & MyGridCell.ColumnNumber
            StatusBar1.Update()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub DataGrid2_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrid2.EnabledChanged

    End Sub

    Private Sub DataGrid2_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrid2.GotFocus
    End Sub

    Private Sub DataGrid2_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrid2.LostFocus
    End Sub

    Private Sub DataGrid2_TabStopChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrid2.TabStopChanged
        Try
            count += 1
            StatusBar1.Panels(0).Text = count
        Catch ex As Exception
        End Try

    End Sub

    Private Sub DataGrid2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        StatusBar1.Panels(0).Text = "working"
    End Sub

    Private Sub DataView1_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles DataView1.ListChanged


    End Sub

    Private Sub RadioButton21_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton21.CheckedChanged

    End Sub

    ''' <summary>
    ''' Selecting this menu sets the text of MenuItem13 each time.
    ''' </summary>
    Private Sub MenuItem11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem11.Select
        MenuItem13.Text = "SIMSdocumentation"
    End Sub

    Private Sub TrackBar2_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrackBar2.MouseWheel
    End Sub

    Private Sub TrackBar3_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrackBar3.MouseWheel
    End Sub

    Private Sub TrackBar1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrackBar1.MouseMove

    End Sub

    ''' <summary>
    ''' Removes the last shape and redraws the remaining shapes onto a fresh copy of the shape-free
    ''' bitmap.
    ''' </summary>
    Private Sub Button46_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button46.Click
        Dim individshape As Integer
        individshape = TankData.Tank.shapes.Shapes.Length - 1
        ' The shape at index 0 is never deleted here, so an array of one element stays as it is.
        If individshape > 0 Then
            DeleteShape(individshape)
        End If

        Dim g As Graphics = PictureBox17.CreateGraphics
        ' Cloning keeps BMPWithoutShapes untouched, so it can serve as the clean base for every
        ' redraw.
        Common.CommonAtt.AppBMP = Common.CommonAtt.BMPWithoutShapes.Clone
        Dim DrawShape As New DrawGraphicData
        Dim DrawBmp As Graphics = Graphics.FromImage(Common.CommonAtt.AppBMP)
        ' The shapes, including NewShape, are drawn into AppBMP, which then becomes the picture's
        ' image.
        DrawShape.DrawShapes(DrawBmp, PictureBox17, NewShape, False)
        PictureBox17.Image = Common.CommonAtt.AppBMP
        PictureBox17.Update()
        DrawBmp.Dispose()
        g.Dispose()
    End Sub

    Private Sub Panel39_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel39.Paint

    End Sub

    Private Sub GroupBox5_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox5.Enter

    End Sub

    Private Sub ComboBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.TextChanged

    End Sub

    ''' <summary>
    ''' Opens the patch rotation dialog modally and sets ChangingPatch, which is not cleared here.
    ''' </summary>
    Private Sub MenuItem39_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem39.Click
        ChangingPatch = True
        Dim PlateRot As New PatchRot
        ' The dialog is placed 100 pixels right of and below the last recorded mouse point in
        ' PictureBox3, shifted by the picture's and the form's own positions.
        PlateRot.Left = Common.CommonAtt.Pic3Mouse.X + 100 + PictureBox3.Left + Me.Left
        PlateRot.Top = Common.CommonAtt.Pic3Mouse.Y + 100 + PictureBox3.Top + Me.Top
        PlateRot.ShowDialog(Forms.FormParent)
    End Sub

    ''' <summary>
    ''' Removes the last MPI entry from the annular data and redraws the vacuum view at the
    ''' ZoomAppru zoom.
    ''' </summary>
    Private Sub MenuItem40_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem40.Click
        Try
            Dim lastIndex As Integer
            lastIndex = TankData.Tank.Annular.MPI.Length - 1
            TankData.Tank.Annular.MPI(lastIndex) = Nothing
            ' With only one entry, the array is replaced by a new one-element array instead of
            ' being shrunk to nothing. With four entries, ReDim Preserve keeps indices 0 to 2.
            If lastIndex = 0 Then
                TankData.Tank.Annular.MPI = New DataStruct.MPI(0) {}
            Else
                ReDim Preserve TankData.Tank.Annular.MPI(lastIndex - 1)
            End If

            Dim InvertPen As System.Drawing.Pen = New System.Drawing.Pen(Color.White, 12)
            Dim BlackPen As System.Drawing.Pen = New System.Drawing.Pen(Color.Black, 1)
            InvertPen.Dispose()
            BlackPen.Dispose()

            Dim SaveZoom As Double
            ' ZoomFactor is switched to ZoomAppru only for the vacuum draw and restored
            ' afterwards; if DrawVac throws, the inner Catch skips the restore.
            SaveZoom = Common.CommonAtt.ZoomFactor


            Try
                Common.CommonAtt.ZoomFactor = Common.CommonAtt.ZoomAppru

                Me.Cursor = Cursors.WaitCursor
                ' The Vacuum object draws into CommonAtt.VACBMP, which is then shown in
                ' PictureBox11.
                Dim myvac As New Vacuum(Me, PictureBox11, StatusBar1, VacInfoLabel, VacMenu)

                myvac.DrawVac(PictureBox11, PictureBox1)
                PictureBox11.Image = Common.CommonAtt.VACBMP
                Me.Cursor = Cursors.Default
                Common.CommonAtt.ZoomFactor = SaveZoom

                Me.Cursor = Cursors.Default
            Catch ex As Exception
            End Try

        Catch

        End Try
    End Sub

    Private Sub MenuItem1_Select(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Select
        ' In a demo build these menu entries are hidden each time MenuItem1 is selected.
        If DEMO = True Then
            MenuItem4.Visible = False
            MenuItem37.Visible = False
            MenuItem5.Visible = False
            MenuItem23.Visible = False
            MenuItem9.Visible = False
            MenuItem8.Visible = False
            MenuItem20.Visible = False
        End If
    End Sub

    Private Sub Form1_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Closed

    End Sub

    ''' <summary>
    ''' Redraws the current plate with its scales, first turning an unset row or plate into 1.
    ''' </summary>
    Private Sub DrawRefreshPlate()
        ' For numeric values, Nothing equals 0, so this test and the one below both map 0 to the
        ' first row or plate.
        If Common.CommonAtt.CurrRow = Nothing Then Common.CommonAtt.CurrRow = 1
        If Common.CommonAtt.CurrPlate = Nothing Then Common.CommonAtt.CurrPlate = 1
        EnablePlateControls()
        Dim TempPlate2D As a2DPlate

        TempPlate2D = New a2DPlate

        If Common.CommonAtt.CurrPlate = 0 Then Common.CommonAtt.CurrPlate = 1
        If Common.CommonAtt.CurrRow = 0 Then Common.CommonAtt.CurrRow = 1

        GetMaxDefect()  ' Needed as MAx wallloss to use compare to cove and patches.

        Panel39.Visible = True
        Panel40.Visible = False
        RadioButton6.Enabled = True
        Dim TempDrawPlate As DrawPlate
        TempDrawPlate = New DrawPlate
        Try
            ' TrackBar12's position is passed to the plate drawing, and the horizontal and
            ' vertical scales are drawn after the plate.
            TempDrawPlate.DrawSinglePlate(Common.CommonAtt.CurrRow, Common.CommonAtt.CurrPlate, PictureBox3, TrackBar12.Value, True)
            TempDrawPlate.DrawHScale(HorScaleBox)
            TempDrawPlate.DrawVScale(VerScaleBox)

            HorScaleBox.Update()  ' to re-update to text font area.
            VerScaleBox.Update()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The menu check shows the tracks as visible, so it is the inverse of HidePlateTracks; the
    ''' plate is then redrawn.
    ''' </summary>
    Private Sub MenuItem43_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem43.Click
        If Common.CommonAtt.HidePlateTracks = True Then
            Common.CommonAtt.HidePlateTracks = False
            MenuItem43.Checked = True
        Else
            Common.CommonAtt.HidePlateTracks = True
            MenuItem43.Checked = False
        End If

        ' The annular plate is redrawn when it is the current view; otherwise the current plate is
        ' redrawn through DrawRefreshPlate.
        If Common.CommonAtt.DrawAnnularPlate = True Then
            DrawAnnularPlate()
        Else
            DrawRefreshPlate()
        End If

    End Sub

    Private Sub MenuItem45_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem45.Click
        If Common.CommonAtt.HideTransverse = True Then
            Common.CommonAtt.HideTransverse = False
            MenuItem45.Checked = True
        Else
            Common.CommonAtt.HideTransverse = True
            MenuItem45.Checked = False
        End If
        If Common.CommonAtt.DrawAnnularPlate = True Then
            DrawAnnularPlate()
        Else
            DrawRefreshPlate()
        End If

    End Sub

    ''' <summary>
    ''' Toggles PlateToFront, keeps the menu check equal to it, and redraws the current view.
    ''' </summary>
    Private Sub MenuItem44_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem44.Click
        If Common.CommonAtt.PlateToFront = False Then
            Common.CommonAtt.PlateToFront = True
            MenuItem44.Checked = True
        Else
            Common.CommonAtt.PlateToFront = False
            MenuItem44.Checked = False
        End If
        If Common.CommonAtt.DrawAnnularPlate = True Then
            DrawAnnularPlate()
        Else
            DrawRefreshPlate()
        End If

    End Sub

    ''' <summary>
    ''' Flips Trackfill and sets both check boxes and the menu item to the opposite of the new
    ''' value. Passing False changes the state without any redraw.
    ''' </summary>
    Public Sub TransparentTracks(ByVal DrawPictures As Boolean)
        If Common.CommonAtt.Trackfill = False Then
            Try
                ' Setting Checked in code does not raise the Click event, so these updates do not
                ' call TransparentTracks again.
                CheckBox12.Checked = False
                CheckBox22.Checked = False
                MenuItem46.Checked = False
                Common.CommonAtt.Trackfill = True
            Catch ex As Exception
            End Try
        Else
            Try
                CheckBox12.Checked = True
                MenuItem46.Checked = True
                CheckBox22.Checked = True
                Common.CommonAtt.Trackfill = False
            Catch ex As Exception
            End Try
        End If

        If DrawPictures = True Then
            ' The zoom view is redrawn first, then the annular plate or the current plate,
            ' depending on the active view.
            DrawZoomingMouseUp()

            If Common.CommonAtt.DrawAnnularPlate = True Then
                DrawAnnularPlate()
            Else
                DrawRefreshPlate()
            End If
        End If
    End Sub

    Private Sub CheckBox12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox12.Click
        TransparentTracks(True)
    End Sub

    Private Sub MenuItem46_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem46.Click
        TransparentTracks(True)
    End Sub

    Private Sub Label83_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label83.Click

    End Sub

    ''' <summary>
    ''' The edit-plate menu item toggles the same HideTransverse flag as MenuItem45, so both checks
    ''' are kept in step before the edit plate is redrawn.
    ''' </summary>
    Private Sub MenuItem47_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem47.Click
        If Common.CommonAtt.HideTransverse = True Then
            Common.CommonAtt.HideTransverse = False
            MenuItem45.Checked = True
            MenuItem47.Checked = True
        Else
            Common.CommonAtt.HideTransverse = True
            MenuItem45.Checked = False
            MenuItem47.Checked = False
        End If

        RedrawEditPlate()
    End Sub

    ''' <summary>
    ''' Same pairing as above, for PlateToFront with MenuItem44.
    ''' </summary>
    Private Sub MenuItem49_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem49.Click
        If Common.CommonAtt.PlateToFront = False Then
            Common.CommonAtt.PlateToFront = True
            MenuItem44.Checked = True
            MenuItem49.Checked = True
        Else
            Common.CommonAtt.PlateToFront = False
            MenuItem44.Checked = False
            MenuItem49.Checked = False
        End If

        RedrawEditPlate()
    End Sub

    ''' <summary>
    ''' A full version hides the overlay and redraws the edited plate at EditPlateScale; a read-only
    ''' version shows the notice instead. The cursor is reset in either case.
    ''' </summary>
    Private Sub RedrawEditPlate()
        If FULL_VERSION Then
            Panel44.Visible = False
            Dim plate As New DrawPlate

            plate.DrawEditPlate(EditRow, EditPlate, PictureBox10, Common.CommonAtt.EditPlateScale, False)
        Else ' read only
            paint_Read_Only()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Copies the trackbar angle into both CommonAtt.NorthAngle and TankData.North, refreshes the
    ''' label and draws the north marker directly onto PictureBox1.
    ''' </summary>
    Public Sub ChangeNorthDirection()

        Common.CommonAtt.NorthAngle = TrackBar19.Value
        TankData.North.Angle = TrackBar19.Value
        SetNorthIndicatorText()
        Try
            Dim GR As Graphics
            ' Drawing through CreateGraphics puts the marker on the control surface only, so a
            ' later repaint of PictureBox1 shows its image without it.
            GR = PictureBox1.CreateGraphics()
            Dim DrawNorth1 As New DrawGraphicData
            DrawNorth1.DrawNorth(GR, PictureBox1)
            PictureBox1.Update()
            GR.Dispose()
        Catch ex As Exception
        End Try

    End Sub

    Public Sub SetNorthIndicatorText()
        ' The label shows the angle turned by 180 degrees; for example 90 is shown as 270 and 200
        ' as 20.
        If Common.CommonAtt.NorthAngle < 180 Then
            Label140.Text = "North Direction: " & Common.CommonAtt.NorthAngle + 180 & " degrees"
        Else
            Label140.Text = "North Direction: " & Common.CommonAtt.NorthAngle - 180 & " degrees"
        End If
    End Sub

    ''' <summary>
    ''' A key release also calls DrawZoomingMouseUp for a full redraw, while scrolling only updates
    ''' the north marker.
    ''' </summary>
    Private Sub TrackBar19_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TrackBar19.KeyUp
        ChangeNorthDirection()
        DrawZoomingMouseUp()
    End Sub

    Private Sub TrackBar19_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar19.Scroll
        ChangeNorthDirection()
    End Sub

    ''' <summary>
    ''' The trackbar and label follow the check box, and the tank is redrawn with the new ShowNorth
    ''' setting.
    ''' </summary>
    Private Sub CheckBox13_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox13.CheckedChanged
        Common.CommonAtt.ShowNorth = CheckBox13.Checked
        TrackBar19.Enabled = CheckBox13.Checked
        Label140.Enabled = CheckBox13.Checked
        ' DoEvents before and after DrawTank lets pending paint messages run, so the redraw is not
        ' overdrawn by queued paints.
        Application.DoEvents()
        DrawTank()
        Application.DoEvents()
    End Sub
End Class
