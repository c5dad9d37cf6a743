' Handles zooming and navigation for the tank view: PictureBox1 is the main tank drawing and
' PictureBox2 is a thumbnail of the whole map. On the thumbnail, a red box marks the visible
' region and a black-and-white box follows the mouse. Clicking the thumbnail turns the click
' position into scroll offsets, redraws the tank through DrawTank and moves the red box with
' ZoomChangeThumbnailZoom. Trackbars and radio buttons set the zoom factor and thresholds, and
' each change ends in FillControl followed by DrawTank. Erasing either box works by repainting its
' area from THUMBBMP. ImageXScan and ImageYScan measure the thumbnail's white margins and depend
' on THUMBBMP being set.
Imports FloormapVS.Common
Imports System.Threading
Imports Newtonsoft.Json
Imports MilaBex

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set when a button other than left or right shows the context menu in PictureBox1_MouseUp;
    ''' the next left-button release then skips the drag scroll and clears the flag.
    ''' </summary>
    Dim context_menu_displayed As Boolean
    ''' <summary>
    ''' While True, PictureBox1_MouseMove does nothing at all.
    ''' </summary>
    Private ScrollInProgress As Boolean
    ''' <summary>
    ''' Last hover box drawn on the thumbnail by PictureBox2_MouseMove, already grown by 2 pixels on
    ''' each side so repainting it from THUMBBMP erases both outlines; ZoomChangeThumbnailZoom also
    ''' reads it to decide where the red box is centred.
    ''' </summary>
    Private PrevZoomRect As Rectangle
    ''' <summary>
    ''' Last red box drawn on the thumbnail; it is grown by 2 pixels on each side just before being
    ''' repainted from THUMBBMP, then replaced by the new box.
    ''' </summary>
    Private PrevPosZoomRect As Rectangle
    ''' <summary>
    ''' Must be True for a left-button drag to scroll in PictureBox1_MouseMove and for the release
    ''' scroll in PictureBox1_MouseUp, which clears it.
    ''' </summary>
    Private Pic1MouseDown As Boolean
    Private PrevMousePos As MouseEventArgs
    ''' <summary>
    ''' Position of the previous drag step; the drag delta in PictureBox1_MouseMove is measured from
    ''' it.
    ''' </summary>
    Private PrevMouseScrollPos As MouseEventArgs
    ''' <summary>
    ''' Last per-move scroll percentage applied on each axis during a drag.
    ''' </summary>
    Private PrevPercentageX As Double
    Private PrevPercentageY As Double
    ''' <summary>
    ''' Until this is True, PictureBox1_MouseMove exits immediately, so no dragging or hovering
    ''' happens on the tank view.
    ''' </summary>
    Public Shared CoverSquashed As Boolean
    ''' <summary>
    ''' True while the logo is squashed (Logo.LogoSquash); Logo.LogoStretch animates only then.
    ''' </summary>
    Public Shared LogoSquashed As Boolean

    ''' <summary>
    ''' Saved max-threshold trackbar value, kept so ShowNormalDiscontinuitiesOptions can restore it
    ''' after max-value mode has forced MaxScroll(100).
    ''' </summary>
    Private TempMaxThresholdVal As Integer
    ''' <summary>
    ''' Serialises DrawTank so two redraws never run the tank drawing at the same time.
    ''' </summary>
    Private DrawingLock As New Object
    ''' <summary>
    ''' Drawing helper used by DrawTank; DrawThumbnail declares its own local of the same name and
    ''' does not touch this field.
    ''' </summary>
    Private DGD As DrawGraphicData
    ''' <summary>
    ''' True while the release scroll runs in PictureBox1_MouseUp; drag steps in
    ''' PictureBox1_MouseMove are skipped until it is cleared.
    ''' </summary>
    Private DrawingInProgress As Boolean
    ''' <summary>
    ''' PictureBox1_MouseMove declares locals X and Y that shadow these fields.
    ''' </summary>
    Public X As Integer
    Public Y As Integer

    Friend WithEvents TrackBar23 As TrackBar
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents Tank_View As TabPage
    Friend WithEvents CheckBox3 As CheckBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents TrackBar2 As TrackBar
    Friend WithEvents TrackBar3 As TrackBar
    Friend WithEvents Label19 As Label
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents RadioButton4 As RadioButton
    Friend WithEvents Label22 As Label

    ''' <summary>
    ''' Recomputes the red box after a zoom change or a thumbnail click and repaints it; nothing
    ''' happens while either scroll maximum is 0.
    ''' </summary>
    Private Sub ZoomChangeThumbnailZoom()

        Dim X1 As Double
        Dim Y1 As Double

        Dim ClientRect As Rectangle

        Dim NewZoomRect As Rectangle

        Dim MapWidth As Integer
        Dim MapHeight As Integer

        'be sure that the thumbnail canvas has been set properly
        Dim ImageX As Integer = ImageXScan()
        Dim ImageY As Integer = ImageYScan()

        ClientRect = New Rectangle
        ClientRect.X = ImageX
        ClientRect.Y = ImageY
        ' The same margin is taken off both sides, so the image is taken to be centred in the
        ' thumbnail.
        ClientRect.Height = PictureBox2.Height - ImageY - ImageY
        ClientRect.Width = PictureBox2.Width - ImageX - ImageX

        If CommonAtt.VScroll.Maximum <> 0 AndAlso CommonAtt.HScroll.Maximum <> 0 Then
            Dim DimVert As Double
            Dim DimHori As Double

            Dim tempmaxvert As Integer
            Dim tempmaxhori As Integer

            tempmaxvert = CommonAtt.VScroll.Maximum
            tempmaxvert = tempmaxvert * 2
            ' Rounds the scroll percentage to a step of 1/(2*Maximum) and shifts it by 0.5, so a
            ' percentage in -0.5..0.5 becomes a fraction 0..1. E.g. Maximum 100 and Percentage
            ' -0.25 give CInt(-50)/200 + 0.5 = 0.25.
            DimVert = CInt((CommonAtt.VScroll.Maximum * 2) * CommonAtt.VScroll.Percentage) / tempmaxvert + 0.5

            tempmaxhori = CommonAtt.HScroll.Maximum
            tempmaxhori = tempmaxhori * 2
            DimHori = CInt((CommonAtt.HScroll.Maximum * 2) * CommonAtt.HScroll.Percentage) / tempmaxhori + 0.5

            ' Centre of the visible region in thumbnail pixels, measured from the image margin.
            X1 = (ClientRect.Width * DimHori) + ImageX
            Y1 = (ClientRect.Height * DimVert) + ImageY

            ' The box shrinks as zoom grows, with different divisors per axis. E.g. width 850 at
            ' ZoomFactor 1 gives 850*1.7/10 = 144.5, which CInt rounds to 144; at ZoomFactor 2 it
            ' gives 72.
            MapWidth = CInt((PictureBox1.Width / (ZoomFactor / 1.7)) / 10)
            MapHeight = CInt((PictureBox1.Height / (ZoomFactor / 2)) / 10)


            NewZoomRect = New Rectangle

            'assume scroll bar is zoomed off the thumb
            If PrevZoomRect.X <= 0 And PrevZoomRect.Y <= 0 Then

                NewZoomRect.X = X1 - (MapWidth / 2)
                NewZoomRect.Y = Y1 - (MapHeight / 2)

            Else
                ' Keeps the centre of the last hover box, so a box placed by a click stays centred
                ' on the click while its size changes.
                NewZoomRect.X = PrevZoomRect.X + (PrevZoomRect.Width / 2) - (MapWidth / 2)
                NewZoomRect.Y = PrevZoomRect.Y + (PrevZoomRect.Height / 2) - (MapHeight / 2)
            End If

            NewZoomRect.Width = MapWidth
            NewZoomRect.Height = MapHeight

            ' Growing the old box by 2 pixels each side makes the repaint cover the full outline,
            ' since DrawRectangle draws one pixel past the width and height.
            PrevPosZoomRect.X -= 2
            PrevPosZoomRect.Y -= 2
            PrevPosZoomRect.Width += 4
            PrevPosZoomRect.Height += 4

            'paint white rectangle over red one to prep for new zoom factor
            Dim g As Graphics = PictureBox2.CreateGraphics()
            ' Copies the same rectangle of THUMBBMP onto the thumbnail, restoring the background
            ' under the old red box.
            g.DrawImage(THUMBBMP, PrevPosZoomRect, PrevPosZoomRect, GraphicsUnit.Pixel)
            g.DrawRectangle(Pens.Red, NewZoomRect)

            ' Stored so the next call, or a hover redraw, can erase or repaint this box.
            PrevPosZoomRect = NewZoomRect

            Label22.Text = ("Zoom Factor: " & ZoomFactor)
            PictureBox2.Update()
            g.Dispose()
            GC.Collect()

        End If

    End Sub

    ''' <summary>
    ''' Places the red box from the current scroll offsets plus a drag delta from Pt1 to Pt2,
    ''' without redrawing the thumbnail image itself.
    ''' </summary>
    Private Sub ZoomMoveThumbnailZoom(ByVal Pt1 As Point, ByVal Pt2 As Point)
        'eliminate the need to ever redo the thumbnail image
        'be sure that the thumbnail canvas has been set properly

        Dim X1 As Double
        Dim Y1 As Double

        Dim ClientRect As Rectangle

        Dim NewZoomRect As Rectangle

        Dim MapWidth As Integer
        Dim MapHeight As Integer

        Dim ImageX As Integer = ImageXScan()
        Dim ImageY As Integer = ImageYScan()

        ClientRect = New Rectangle
        ClientRect.X = ImageX
        ClientRect.Y = ImageY
        ClientRect.Height = PictureBox2.Height - ImageY - ImageY
        ClientRect.Width = PictureBox2.Width - ImageX - ImageX

        'only redraw scroll bars if they are active
        If CommonAtt.VScroll.Maximum = 0 OrElse CommonAtt.HScroll.Maximum = 0 Then Exit Sub

        ' Thumbnail pixels per unit of TotalMaxLength; the width-based ratio is used for both
        ' axes.
        Dim ClientPerPix As Double = ClientRect.Width / TotalMaxLength
        ' Adds the drag delta to the scroll offset and divides by CommonAtt.Scale to convert
        ' screen pixels into map units.
        Dim RmapOffsetX As Double = ((ScrollOffsetX) + (Pt2.X - Pt1.X)) / CommonAtt.Scale
        Dim RmapOffsetY As Double = ((ScrollOffsetY) + (Pt2.Y - Pt1.Y)) / CommonAtt.Scale
        Dim GraphicDat As New GraphicsData

        X1 = RmapOffsetX * ClientPerPix
        Y1 = (RmapOffsetY * ClientPerPix)

        MapWidth = CInt((PictureBox1.Width / (ZoomFactor / 1.7)) / 10)
        MapHeight = CInt((PictureBox1.Height / (ZoomFactor / 2)) / 10)

        NewZoomRect = New Rectangle
        ' The box is placed relative to the centre and moves opposite to the offset. E.g. margin
        ' 0, width 200, MapWidth 72 and X1 60 give 100 - 36 - 60 = 4.
        NewZoomRect.X = ImageX + (ClientRect.Width / 2) - (MapWidth / 2) - X1
        NewZoomRect.Y = ImageY + (ClientRect.Height / 2) - (MapHeight / 2) - Y1
        NewZoomRect.Width = MapWidth
        NewZoomRect.Height = MapHeight

        PrevPosZoomRect.X -= 2
        PrevPosZoomRect.Y -= 2
        PrevPosZoomRect.Width += 4
        PrevPosZoomRect.Height += 4

        'paint white rectangle over red one to prep for new zoom factor
        Dim g As Graphics = PictureBox2.CreateGraphics()
        g.DrawImage(THUMBBMP, PrevPosZoomRect, PrevPosZoomRect, GraphicsUnit.Pixel)
        g.DrawRectangle(Pens.Red, NewZoomRect)

        PrevPosZoomRect = NewZoomRect

        Label22.Text = ("Zoom Factor: " & ZoomFactor)
        PictureBox2.Update()
        g.Dispose()
        GC.Collect()
    End Sub

    ''' <summary>
    ''' The zoom is applied only when the trackbar is released, not on every scroll step.
    ''' </summary>
    Private Sub TrackBar1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrackBar1.MouseUp
        ZoomScroll(False)

        DrawZoomingMouseUp()
    End Sub
    Public Sub DrawZoomingMouseUp()
        ' Disabled during the redraw so the trackbar cannot start another zoom until this one
        ' finishes.
        TrackBar1.Enabled = False
        ' The trackbar works in tenths, e.g. a value of 17 gives ZoomFactor 1.7.
        ZoomFactor = CSng(TrackBar1.Value / 10)
        ZoomFactor_Tank_Temp = ZoomFactor

        Dim FillData As New FillGraphicData
        ' The control is refilled before DrawTank so the tank is drawn at the new zoom factor.
        FillData.FillControl(PictureBox1, False, False, False)
        Cursor = Cursors.WaitCursor

        'Since zooming relaunches floormap destroy and recreate all views based on new zoom factor
        DrawTank()

        Label7.Text = ScrollOffsetX

        Me.Cursor = Cursors.Default

        TrackBar1.Enabled = True
    End Sub
    Private Sub TrackBar2_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar2.Scroll
        'sets the min threshold and draws it.
        MinScroll(TrackBar2.Value)
        ' Snapshots the max threshold from TrackBar3 so a later switch back to normal
        ' discontinuities can restore it.
        TempMaxThresholdVal = TrackBar3.Value
    End Sub
    Private Sub TrackBar3_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar3.Scroll
        'sets the max threshold
        MaxScroll(TrackBar3.Value)
        TempMaxThresholdVal = TrackBar3.Value
    End Sub
    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        'show All Discontinuities
        If RadioButton3.Checked And TabControl1.SelectedTab.Text = "Tank View" Then
            ShowNormalDiscontinuitiesOptions(DrawType.DrawTank)
        End If
    End Sub

    ''' <summary>
    ''' Switches the tank view back to normal discontinuities mode, restores the saved max threshold
    ''' and redraws the view given by WhatToDraw, but only once data is loaded.
    ''' </summary>
    Public Sub ShowNormalDiscontinuitiesOptions(ByVal WhatToDraw As DrawType)
        ShowMaxTrack = False
        TrackBar23.Enabled = False
        ShowBloatedDefects = False
        ' If RadioButton3 was not already checked, this raises RadioButton3_CheckedChanged, which
        ' runs this method again with DrawType.DrawTank when the Tank View tab is selected.
        RadioButton3.Checked = True
        RadioButton18.Checked = True
        If LoadFlag Then
            CheckBox12.Enabled = True
            CheckBox3.Enabled = True
            TrackBar3.Enabled = True
            Label19.Enabled = True
            ' Setting TrackBar.Value outside Minimum..Maximum throws ArgumentOutOfRangeException;
            ' it is swallowed, so MaxScroll is skipped but the redraw still happens.
            Try
                TrackBar3.Value = TempMaxThresholdVal
                MaxScroll(TempMaxThresholdVal)
            Catch ex As Exception
            End Try
            RowPlateText = True

            'Need to redraw row numbers.
            TankData.Tank.RowPlateNumbering = True

            Cursor = Cursors.WaitCursor

            Select Case WhatToDraw
                Case DrawType.DrawTank
                    DrawTank()
                Case DrawType.DrawTankComparison
                    RedrawComparisonTank()
            End Select

            Cursor = Cursors.Default
        End If
    End Sub
    Private Sub RadioButton4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton4.CheckedChanged
        'max value
        ShowMaxTrack = RadioButton4.Checked
        ShowBloatedDefects = False
        TrackBar23.Enabled = False
        If LoadFlag Then
            If RadioButton4.Checked Then
                CheckBox3.Enabled = False
                CheckBox12.Enabled = False
                ' Keeps the user's threshold before forcing it to 100, so
                ' ShowNormalDiscontinuitiesOptions can put it back.
                TempMaxThresholdVal = TrackBar3.Value
                MaxScroll(100)

                'Since Normal Discontinuities was changed need to redraw row plate numbering.
                RowPlateText = True
                TankData.Tank.RowPlateNumbering = True

                Cursor = Cursors.WaitCursor
                DrawTank()
            End If

        End If
        ' Cursors are reset even when the button was unchecked and nothing was drawn.
        PictureBox1.Cursor = Cursors.Default
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub TrackBar3_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrackBar3.MouseUp
        DrawMaxThresholdChange()
    End Sub

    Private Sub DrawMaxThresholdChange()
        Try
            'sets the max threshold
            ScrollOffsetX_Tank_temp = ScrollOffsetX
            ScrollOffsetY_Tank_temp = ScrollOffsetY
            Cursor = Cursors.WaitCursor
            Dim TempFill As New FillGraphicData
            TempFill.FillControl(PictureBox1, False, False, False)
            DrawTank()
            Cursor = Cursors.Default
            PictureBox1.Cursor = Cursors.Default
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Redraws the thumbnail, refills the tank control while keeping its scroll position, marks
    ''' both axes as not moving and redraws the tank.
    ''' </summary>
    Private Sub FillandDrawTank(ByVal DrawThumb As Boolean)
        Dim CurrentControlsDraw As New FillGraphicData

        DrawThumbnail()

        ' Offsets are captured as whole numbers before FillControl and written back after it, so
        ' the redraw uses the position from before the call.
        Dim curScrollOffsetX As Integer = CInt(ScrollOffsetX)
        Dim curScrollOffsetY As Integer = CInt(ScrollOffsetY)

        CurrentControlsDraw.FillControl(PictureBox1, False, False, False)

        ScrollOffsetX = curScrollOffsetX
        ScrollOffsetY = curScrollOffsetY
        CurrentControlsDraw.VertMovement(False)
        CurrentControlsDraw.HorMovement(False)

        DrawTank()
    End Sub

    ''' <summary>
    ''' Redraws the tank into PictureBox1 through DGD.DrawControl under DrawingLock; it does nothing
    ''' until LoadFlag is set, and drawing exceptions are ignored.
    ''' </summary>
    Public Sub DrawTank()
        SyncLock DrawingLock
            'exit if tank data is not loaded
            If Not LoadFlag Then
                Exit Sub
            End If

            Cursor = Cursors.WaitCursor

            Dim PicGraphics As Graphics = Nothing

            Try

                PicGraphics = PictureBox1.CreateGraphics

                DGD.DrawControl(Me.PictureBox1, True)

            Catch ex As Exception
            End Try

            PicGraphics.Dispose()
            Cursor = Cursors.Default

            PictureBox1.Cursor = Cursors.Default
        End SyncLock
    End Sub


    ''' <summary>
    ''' Draws the thumbnail into PictureBox2 from the state of PictureBox1.
    ''' </summary>
    Public Sub DrawThumbnail()
        Dim DGD As New DrawGraphicData
        DGD.ZoomBoxDrawControl(PictureBox2, PictureBox1)
    End Sub

    Private Sub TrackBar2_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrackBar2.MouseUp
        DrawMinThresholdChange()
    End Sub
    ''' <summary>
    ''' Same refill and redraw as DrawMaxThresholdChange, but the scroll offsets are not saved to
    ''' the tank temp values.
    ''' </summary>
    Private Sub DrawMinThresholdChange()
        Try
            Cursor = Cursors.WaitCursor
            Dim TempFill As New FillGraphicData
            TempFill.FillControl(PictureBox1, False, False, False)
            DrawTank()
            Cursor = Cursors.Default
            PictureBox1.Cursor = Cursors.Default
        Catch ex As Exception
            'do nothing
        End Try
    End Sub
    Private Sub PictureBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox2.Click
        'mouse up performs this.
    End Sub
    Private Sub PictureBox2_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseMove
        Try

            ' Stored for ZoomBoxMouseMoveThread, which reads the mouse position from it.
            ZoomBoxMouse = e

            ' The new thread only calls Invoke, so ZoomBoxMouseMoveThread itself runs on the UI
            ' thread while this thread waits for it.
            Dim ZThread As New Thread(Sub() Invoke(New MethodInvoker(AddressOf ZoomBoxMouseMoveThread)))
            ZThread.Start()

            Dim g As Graphics = PictureBox2.CreateGraphics()
            Cursor = Cursors.Cross

            Dim ImageX As Integer = ImageXScan()
            Dim ImageY As Integer = ImageYScan()

            Dim ClientRect As Rectangle
            ClientRect = New Rectangle
            ClientRect.X = ImageX
            ClientRect.Y = ImageY
            ClientRect.Height = PictureBox2.Height - ImageY - ImageY
            ClientRect.Width = PictureBox2.Width - ImageX - ImageX

            'get the x and y scale of the defect
            Dim ZoomRect As Rectangle
            ZoomRect = New Rectangle
            Dim ZoomRectFloat As RectangleF
            ZoomRectFloat = New RectangleF

            'set the X and Y attributes of the rectangle to follow the mouse
            ZoomRect.Width = CInt((PictureBox1.Width / (ZoomFactor / 1.7)) / 10)
            ZoomRect.Height = CInt((PictureBox1.Height / (ZoomFactor / 2)) / 10)
            ZoomRect.X = CInt(e.X - (ZoomRect.Width / 2))
            ZoomRect.Y = CInt(e.Y - (ZoomRect.Height / 2))

            'draw normally with white outline and black inline
            ZoomRectFloat.X = ZoomRect.X - 1
            ZoomRectFloat.Y = ZoomRect.Y - 1
            ZoomRectFloat.Width = ZoomRect.Width + 2
            ZoomRectFloat.Height = ZoomRect.Height + 2

            'paint white rectangle over red one to prep for new zoom factor
            g.DrawImage(THUMBBMP, PrevZoomRect, PrevZoomRect, GraphicsUnit.Pixel)
            g.DrawRectangle(Pens.Red, PrevPosZoomRect)

            ZoomRect.X = ZoomRect.X + 1
            ZoomRect.Y = ZoomRect.Y + 1
            g.DrawRectangle(Pens.White, ZoomRect)
            ZoomRect.X = ZoomRect.X - 1
            ZoomRect.Y = ZoomRect.Y - 1

            'draw rectangle with black pen
            g.DrawRectangle(Pens.Black, ZoomRect)

            ' The stored box spans from 2 pixels before to 2 pixels past the drawn outlines, so
            ' the next erase covers the white outline offset by one pixel as well.
            ZoomRect.X = ZoomRect.X - 2
            ZoomRect.Y = ZoomRect.Y - 2
            ZoomRectFloat.Width = ZoomRectFloat.Width + 4
            ZoomRectFloat.Height = ZoomRectFloat.Height + 4
            ZoomRect.Width = ZoomRect.Width + 4
            ZoomRect.Height = ZoomRect.Height + 4

            PrevZoomRect = ZoomRect
            PictureBox2.Update()
            g.Dispose()

        Catch ex As Exception
            'ignore
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first row in the column just right of centre where the red, green and blue
    ''' channels all differ from 255, which is the top margin of the thumbnail image. With no such
    ''' pixel, or on any exception, the function falls through and returns 0. A pixel with only one
    ''' channel at 255, such as pure red, also counts as margin.
    ''' </summary>
    Public Function ImageYScan() As Integer
        Try
            'find the y origin of the image

            Dim Hi As Integer = THUMBBMP.Height
            Dim WHalf As Integer = CInt((THUMBBMP.Width / 2) + 1)
            Dim MapBmp As Bitmap

            MapBmp = THUMBBMP

            Dim mycolor As Color
            mycolor = New Color

            Dim WColor As Color
            WColor = Color.White

            Dim scanY As Integer = 0

            For scanY = 0 To Hi - 1
                mycolor = MapBmp.GetPixel(WHalf, scanY)

                If mycolor.R <> 255 And mycolor.G <> 255 And mycolor.B <> 255 Then
                    Return scanY
                End If
            Next

        Catch ex As Exception
            'do nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the first column in the middle row where the red, green and blue channels all differ
    ''' from 255, which is the left margin. It returns 0 when no such pixel is found or an exception
    ''' occurs.
    ''' </summary>
    Public Function ImageXScan() As Integer
        Try
            'find the x origin of the image
            Dim Wide As Integer = THUMBBMP.Width
            Dim HHalf As Integer = CInt(THUMBBMP.Height / 2)
            Dim MapBmp As Bitmap

            MapBmp = THUMBBMP

            Dim mycolor As Color
            mycolor = New Color

            Dim WColor As Color
            WColor = Color.White

            Dim scanX As Integer = 0

            For scanX = 0 To Wide - 1
                mycolor = MapBmp.GetPixel(scanX, HHalf)

                If mycolor.R <> 255 And mycolor.G <> 255 And mycolor.B <> 255 Then
                    Return scanX
                End If
            Next
        Catch ex As Exception
            'do nothing
        End Try
    End Function
    Private Sub PictureBox1_ClientSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.ClientSizeChanged
    End Sub
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Try

            ' Outside the tank tab, the drag state is cleared and the cursor clip released, so a
            ' drag that started there cannot carry over.
            If TabControl1.SelectedTab.Name <> "Tank_View" Then
                Pic1MouseDown = False
                DrawingInProgress = False
                Cursor.Clip = Nothing
                Exit Sub
            End If

            If e.Button = Windows.Forms.MouseButtons.Right Then
                Dim pt As Point
                pt = New Point
                pt.X = e.X
                pt.Y = e.Y

                ' The right button always shows the tank menu, with no annular search.
                TankMenu.Show(PictureBox1, pt)
            Else
                Try

                    Cursor.Clip = Nothing

                    If e.Button = Windows.Forms.MouseButtons.Left Then
                        ' A left release after a drag applies the scroll once, unless a context
                        ' menu was just shown.
                        If Not context_menu_displayed AndAlso Pic1MouseDown Then
                            Pic1MouseDown = False
                            DrawingInProgress = True
                            scrollmouse(e)

                            DrawingInProgress = False
                            GC.Collect()
                        End If
                        context_menu_displayed = False
                    Else
                        Dim ra As Boolean
                        context_menu_displayed = True
                        Dim sr As New SearchRowPlate
                        ' Menu item 1 is enabled only when an annular plate lies above and the
                        ' search finds one under the last mouse position.
                        If TankData.Tank.Annular.IsPlateAbove Then
                            ra = sr.SearchAnnulars(Pic1Mouse, PictureBox1)
                        Else
                            ra = False
                        End If
                        If ra Then
                            TankMenu.MenuItems(1).Enabled = True
                        Else
                            TankMenu.MenuItems(1).Enabled = False
                        End If
                        Dim pt As Point
                        pt = New Point
                        pt.X = e.X
                        pt.Y = e.Y
                        'This variable is used to disable keydowns when the context menu is shown.
                        RightContextMenuFlag = True
                        TankMenu.Show(PictureBox1, pt)
                        ' Disabled again once Show returns, so the item never stays enabled for
                        ' the next menu.
                        TankMenu.MenuItems(1).Enabled = False
                        DrawingInProgress = False
                    End If

                    PictureBox1.Cursor = Cursors.Default

                Catch ex As Exception
                    'just ignore
                End Try
                'so while we are holding the middle button down to scroll then let go we will lose our ability
                'to zoom in on an element.
                ScrollOffsetX_Tank_temp = ScrollOffsetX
                ScrollOffsetY_Tank_temp = ScrollOffsetY
                ZoomFactor_Tank_Temp = ZoomFactor
            End If

        Catch ex As Exception
            'ignore here i think.
        End Try

    End Sub
    Private Sub PictureBox2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseUp
        ZoomMouseUp(e)
    End Sub
    ''' <summary>
    ''' Turns a thumbnail click into scroll offsets, redraws the tank there and moves the red box.
    ''' The click's fraction of the image width, less 0.5, is clamped to -0.5..0.5 and scaled by the
    ''' scroll range with its sign flipped. E.g. ImageX 10, width 200 and e.X 160 give 150/200 - 0.5
    ''' = 0.25, and a range of 0..1000 gives XOffset -250.
    ''' </summary>
    Public Sub ZoomMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        Cursor.Clip = Nothing

        Dim ClientRect As Rectangle
        ClientRect = New Rectangle

        Dim ImageX As Integer = ImageXScan()
        Dim ImageY As Integer = ImageYScan()

        ClientRect.X = ImageX
        ClientRect.Y = ImageY
        ClientRect.Height = PictureBox2.Height - ImageY - ImageY
        ClientRect.Width = PictureBox2.Width - ImageX - ImageX

        Dim FILLDATA As New FillGraphicData

        'Screen pixels per flat map inch
        Dim ClientPerPix As Integer = CInt(ClientRect.Width / TotalMaxLength)

        Dim RmapPerPix As Integer = CInt(CommonAtt.Scale)

        Dim PercentageX As Double
        Dim PercentageY As Double
        Dim HalfDimX As Double
        Dim HalfDimY As Double

        Dim XOffset As Double
        Dim YOffset As Double

        HalfDimX = (ClientRect.Width / 2) + ImageX
        HalfDimY = (ClientRect.Height / 2) + ImageY

        Dim X1 As Double

        X1 = ClientRect.Width

        'gather the percentage for new scroll positions.
        Dim X2 As Double = e.X - HalfDimX
        Dim XMax As Double = -(ClientRect.Width / 2)

        PercentageX = (X2 - XMax) / X1 - 0.5

        Dim Y1 As Double
        Y1 = (ClientRect.Height)

        Dim Y2 As Double = e.Y - HalfDimY
        Dim YMax As Double = -(ClientRect.Height / 2)

        PercentageY = (Y2 - YMax) / Y1 - 0.5

        ' Clicks in the white margin are clamped to the nearest edge of the map.
        If PercentageY < -0.5 Then PercentageY = -0.5
        If PercentageY > 0.5 Then PercentageY = 0.5
        If PercentageX < -0.5 Then PercentageX = -0.5
        If PercentageX > 0.5 Then PercentageX = 0.5

        'Calculate new X and Y offsets based off percentages and return the values for the x and y scroll
        Dim tempHorOffset As Integer
        Dim tempVertOffset As Integer

        tempHorOffset = CommonAtt.HScroll.Minimum
        Dim HmaxOffset As Integer
        HmaxOffset = CommonAtt.HScroll.Maximum
        Dim HDimOffset As Double
        HDimOffset = HmaxOffset - tempHorOffset
        XOffset = -(PercentageX * HDimOffset)

        tempVertOffset = CommonAtt.VScroll.Minimum
        Dim VmaxOffset As Integer
        VmaxOffset = CommonAtt.VScroll.Maximum
        Dim VDimOffset As Double
        VDimOffset = VmaxOffset - tempVertOffset
        YOffset = -(PercentageY * VDimOffset)

        Label7.Text = ("PercentageH: " & PercentageX) & vbCrLf & ", PercentageV: " & Math.Round(PercentageY, 2) & vbCrLf & "XOffset: " & XOffset & vbCrLf & ", YOffset: " & Math.Round(YOffset, 2)

        '_________________________________________________________________________________________________
        '---redraw to fit the proportions you clicked on---
        FILLDATA.FillControl(PictureBox1, True, False, False)
        FILLDATA.ScrollHor(CInt(XOffset))
        FILLDATA.ScrollVert(CInt(YOffset))

        ScrollOffsetX = XOffset
        ScrollOffsetY = YOffset

        DrawTank()

        ' PictureBox1_MouseMove subtracts these from the mouse position when drawing the move
        ' path.
        PreviousHScrollBarValue = CInt(XOffset)
        PreviousVScrollBarValue = CInt(YOffset)

        ' Run last, so the red box is centred on the hover box that was under the click.
        ZoomChangeThumbnailZoom()

        GC.Collect()

    End Sub

    Private Sub PictureBox2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox2.MouseLeave
        Try
            ' Erases the hover box and redraws the red box, leaving only the red box on the
            ' thumbnail.
            Dim g As Graphics = PictureBox2.CreateGraphics()
            g.DrawImage(THUMBBMP, PrevZoomRect, PrevZoomRect, GraphicsUnit.Pixel)
            g.DrawRectangle(Pens.Red, PrevPosZoomRect)
            g.Dispose()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            'ignore
        End Try
    End Sub
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
    End Sub
    ''' <summary>
    ''' Marks both axes as moving and redraws the tank at the current scroll offsets, then records
    ''' the last tank mouse position.
    ''' </summary>
    Private Sub scrollmouse(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim FData As New FillGraphicData
        FData.VertMovement(True)
        FData.HorMovement(True)
        DrawTank()

        Dim Pt1 As Point
        Dim Pt2 As Point

        Pt1 = New Point
        Pt2 = New Point
        Pt2.X = e.X
        Pt2.Y = e.Y
        Pt1.X = PrevMouseScrollPos.X
        Pt2.Y = PrevMouseScrollPos.Y

        PrevMousePos = Pic1Mouse
    End Sub

    'this is a Mouse Move on the Tank_View PictureBox1.
    Private Sub PictureBox1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove

        ' Hover and drag handling are both skipped while a scroll is in progress.
        If Not ScrollInProgress Then

            If CoverSquashed = False Then
                Exit Sub
            End If

            Try
                ' Show our mouse location every time.
                Pic1Mouse = e

                Dim X As Integer = e.X
                Dim Y As Integer = e.Y

                Try
                    If PrevMouseScrollPos IsNot Nothing Then
                        ' An Integer compared with Nothing means 0, so a previous position of
                        ' exactly 0 is replaced by the current one and gives no delta on that
                        ' axis.
                        If PrevMouseScrollPos.X = Nothing Then
                            X = e.X
                        Else
                            X = PrevMouseScrollPos.X
                        End If

                        If PrevMouseScrollPos.Y = Nothing Then
                            Y = e.Y
                        Else
                            Y = PrevMouseScrollPos.Y
                        End If
                    Else
                        ' The first move only seeds the previous position; the delta starts from
                        ' the next move.
                        PrevMouseScrollPos = e
                    End If
                Catch ex As Exception
                    PrevMouseScrollPos = e
                End Try

                If Pic1MouseDown Then
                    ' Also accepts a move whose button matches the buttons Control.MouseButtons
                    ' reports as pressed at that moment.
                    If e.Button = Windows.Forms.MouseButtons.Left Or e.Button = Control.MouseButtons Then
                        ' Drag steps are dropped while the release scroll in PictureBox1_MouseUp
                        ' is running.
                        If DrawingInProgress Then Exit Sub

                        Dim MVMP As New DrawGraphicData
                        Dim dx As Integer = e.X - X
                        Dim dy As Integer = e.Y - Y

                        ' Converts the pixel delta into a change of scroll percentage. E.g.
                        ' Maximum 1000, Scale 2 and dx 10 give 10/1000*2 = 0.02.
                        Dim PercentageX As Double = ((1 / CommonAtt.HScroll.Maximum) * dx) * CommonAtt.Scale
                        Dim PercentageY As Double = ((1 / CommonAtt.VScroll.Maximum) * dy) * CommonAtt.Scale

                        ' A Double compared with Nothing means 0, so a previous value of exactly 0
                        ' is replaced by the current one.
                        If PrevPercentageX = Nothing Then
                            PrevPercentageX = PercentageX
                        End If

                        If PrevPercentageY = Nothing Then
                            PrevPercentageY = PercentageY
                        End If

                        ' Deltas accumulate on the shared scroll percentages, which
                        ' ZoomChangeThumbnailZoom reads to place the red box.
                        CommonAtt.HScroll.Percentage += PercentageX
                        CommonAtt.VScroll.Percentage += PercentageY

                        PrevPercentageX = PercentageX
                        PrevPercentageY = PercentageY
                        ' Moving the reference point each step makes every delta relative to the
                        ' last move rather than to the press point.
                        PrevMouseScrollPos = e

                        MVMP.DrawMovePath(PictureBox1, e.X - PreviousHScrollBarValue, e.Y - PreviousVScrollBarValue)

                        GC.Collect()

                    End If
                Else
                    ' With no button held, Pic1MouseMoveThread handles hovering over the tank.
                    Pic1MouseMoveThread()
                End If
            Catch ex As Exception
                'ignore
            End Try

        End If

    End Sub

End Class
