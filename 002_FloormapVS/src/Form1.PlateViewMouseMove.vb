' Handles mouse movement over the plate view (PictureBox3) for both the single-plate and the
' annular drawing, and turns each move into on-screen feedback. PictureBox3_MouseMove first starts
' MouseOverBlobThread2 on a worker thread and shows the result through ShowDefectInformation.
' Then, guarded by MouseMoveInProgress, it picks one mode: sizing a new patch, moving a selected
' patch, dragging the whole view, or plain tracking of coordinates and scales. In tracking mode it
' asks ShowPolygonLossOnAnnularView or ShowPolygonLossOnPlateView for the loss polygon under the
' cursor. These leave their text in shared CommonAtt label fields, which the handler then draws
' beside the cursor, while the patch-sizing fields above carry state from one move to the next.
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Net.Dns
Imports System.Threading
Imports System.Data.SqlClient
Imports MilaBex.Telerik.WinControls


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Re-entry guard of PictureBox3_MouseMove.
    ''' </summary>
    Private MouseMoveInProgress As Boolean
    ''' <summary>
    ''' Patch plate drag on the plate view: PictureBox3 in screen coordinates, the area the mouse
    ''' may move in, whether the patch outgrows the manway, and the outline and mouse of the last
    ''' move.
    ''' </summary>
    Private ScreenRect As Rectangle
    Private MouseBoundry As RectangleF
    Private LengthExceeds, HeightExceeds, DimensionExceeds As Boolean
    ''' <summary>
    ''' Holds the last drawn patch outline grown by 4 pixels on every side, so repainting this area
    ''' from the plate bitmap on the next move also erases the outline's pen width.
    ''' </summary>
    Private PrevPatchRectangle As Rectangle
    Private PrevPatchMouse As MouseEventArgs
    ''' <summary>
    ''' Looks up the discontinuity under the mouse on the plate view (MouseOverBlobThread2).
    ''' </summary>
    Private MouseOver_Defect_Thread As Thread
    ''' <summary>
    ''' Polygon last reported under the mouse on the annular and plate views (0 = none).
    ''' </summary>
    Private PreviousAnnularIndex, PreviousPlateIndex As Integer



    ''' <summary>
    ''' Works through each move in a fixed order: the defect label first, then the edit-timer idle
    ''' check, then the re-entry guard and an exit when the position has not changed, and only then
    ''' one of the mode branches. Every branch clears MouseMoveInProgress before it leaves; any new
    ''' exit added below the guard must do the same, or every later move returns at the guard.
    ''' </summary>
    Private Sub PictureBox3_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox3.MouseMove

        Try
            Timer_MouseHover.Stop()

        Catch ex As Exception

        End Try

        ' *** create a new thread to display the defect information in plate view 
        If Timer_MouseHover.Enabled = False Then
            ' The worker reads the position from this shared field, and ShowDefectInformation
            ' receives the same field after the join.
            CurrentMousePosForBlob = e
            MouseOver_Defect_Thread = New Thread(AddressOf MouseOverBlobThread2)
            MouseOver_Defect_Thread.Start()
            ' Join waits up to one second; if the worker is still running then, the label below is
            ' built from the shared defect values as they stand at that moment.
            MouseOver_Defect_Thread.Join(1000)

            ShowDefectInformation(CurrentMousePosForBlob, False)
        End If

        ResetLabelLockout = True
        ' With listening on and no button held, a move closer than tolerance to lastpoint only
        ' restarts TimerEditPlateView and returns before any other work; lastpoint starts as the
        ' first event seen here.
        If listening = True And e.Button = Windows.Forms.MouseButtons.None Then
            Dim p As Point = New Point(CurrentMousePosForBlob.X, CurrentMousePosForBlob.Y)
            If IsNothing(lastpoint) Then
                lastpoint = e
            End If
            Dim lp As Point = New Point(lastpoint.X, lastpoint.Y)

            If VectorDistance2D(p, lp) < tolerance Then
                TimerEditPlateView.Stop()
                TimerEditPlateView.Start()
                Exit Sub
            Else
                ' A move beyond tolerance becomes the new reference point and falls through to the
                ' full handling.
                lastpoint = e

            End If
        End If

        ' The edit timer is stopped for every move that gets this far, and in this file it is
        ' restarted only by a move within tolerance above.
        TimerEditPlateView.Stop()
        ' A move that arrives while an earlier one is still being handled is dropped; Pic3Mouse is
        ' set only after the guard passes.
        If MouseMoveInProgress = True Then
            Exit Sub
        Else
            Common.CommonAtt.Pic3Mouse = e
            MouseMoveInProgress = True
            Try
                If Not (Common.CommonAtt.Pic3Mouse_previous Is Nothing) Then
                    ' A move reported at the same pixel as the last handled one releases the guard
                    ' and is dropped.
                    If Common.CommonAtt.Pic3Mouse_previous.X = Common.CommonAtt.Pic3Mouse.X And Common.CommonAtt.Pic3Mouse_previous.Y = Common.CommonAtt.Pic3Mouse.Y Then
                        ' *** ignore if there is no change in mouse position 

                        MouseMoveInProgress = False
                        Exit Sub
                    End If
                End If
            Catch ex As Exception

            End Try

            ' The label thread runs TrackMouseMoveAnnular or TrackMouseMove of a fresh a2DPlate,
            ' chosen by the view type, and is started only when no button is held; the Join near
            ' the end uses the same button test, because joining a thread that was never started
            ' throws.
            Dim a2D As New a2DPlate
            Dim displayLabels As Thread

            ' *** execute new thread to draw scales in plate view 
            If Common.CommonAtt.DrawAnnularPlate = True Then
                displayLabels = New Thread(AddressOf a2D.TrackMouseMoveAnnular)
            Else
                displayLabels = New Thread(AddressOf a2D.TrackMouseMove)
            End If

            displayLabels.Priority = ThreadPriority.Highest

            If e.Button = MouseButtons.None Then
                displayLabels.Start()
            End If

            ' Recorded before any mode branch, so the same-position test above compares against
            ' this move even when a branch returns early.
            Common.CommonAtt.Pic3Mouse_previous = Common.CommonAtt.Pic3Mouse

            ' Patch-sizing mode always ends inside this block; nothing after it runs while
            ' AddPatch is set.
            If AddPatch = True Then
                Dim pth As New Drawing2D.GraphicsPath
                Dim scale As Double
                pth.AddRectangle(SinglePlateStruct.PlateCoor.PlateDimens)
                If Common.CommonAtt.DrawAnnularPlate = True Then
                    scale = AnnularStruct.AnnPlate.PlateViewScale
                Else
                    scale = SinglePlateStruct.PlateCoor.Scale
                End If

                ' While the button stays down from the press at PPStartPt, the drag draws a
                ' rubber-band outline and confines the cursor to a square around the start point
                ' whose half-side is the manway diameter in view pixels.
                If PatchPlateMouseDown = True Then
                    Dim PicGraphics As Graphics
                    PicGraphics = PictureBox3.CreateGraphics()

                    Dim y1 = PPStartPt.Y - e.Y
                    Dim x1 = PPStartPt.X - e.X
                    ' **** get manway to adjust maximum patch size
                    Try
                        ' Text that cannot be parsed falls back to 1000 mm and the box is
                        ' rewritten with that value, so the limit is always set before it is used.
                        TankData.Tank.ManwayDiameter = Measure_ConvertToMM(CDbl(TextBox22.Text))
                    Catch ex As Exception
                        TankData.Tank.ManwayDiameter = 1000
                        TextBox22.Text = Measure_Display(1000)

                    End Try
                    If x1 < 0 Then
                        x1 = x1 * -1
                    End If
                    If y1 < 0 Then
                        y1 = y1 * -1
                    End If

                    ' *** get the screen coordinate of Picturebox3
                    '*** in this part the cursor is movable from outside until the edge of the screen
                    ScreenRect = PictureBox3.RectangleToScreen(PictureBox3.ClientRectangle)
                    ' *** create mouse boundary for area on the screen that restricts the boundary of an item the is being moved 
                    ' *** this conversion allow for the screen to be use for multi-monitor
                    If Common.CommonAtt.DrawAnnularPlate = True Then
                        ' The annular view bounds the mouse by the whole control and the plate
                        ' view by the plate rectangle; either way the offset below moves the
                        ' bounds from client to screen coordinates.
                        MouseBoundry = New Rectangle(0, 0, ScreenRect.Width, ScreenRect.Height)
                    Else
                        MouseBoundry = SinglePlateStruct.PlateCoor.PlateDimens
                    End If
                    MouseBoundry.X += ScreenRect.X
                    MouseBoundry.Y += ScreenRect.Y

                    ' *** screen location for manway size
                    ' *** this rectangle is the current patch size that may be adjusted to be drawn outside its parent Plateview  
                    Dim manwayscale As Double = TankData.Tank.ManwayDiameter * scale
                    Dim ClipRect As New Rectangle
                    ' manwayscale is a Double while the rectangle fields are Integer, so these
                    ' positions are rounded to whole pixels.
                    ClipRect.X = PPStartPt.X - manwayscale
                    ClipRect.Y = PPStartPt.Y - manwayscale

                    ' *** get the width and height of the manway to the nearest  edge or corner 
                    ' *** with the PPStartPt as the center of the manway 
                    Dim dest = PPStartPt.Y - ClipRect.Y
                    Dim destx = PPStartPt.X - ClipRect.X

                    Dim srcx = PPStartPt.X - ClipRect.X
                    Dim scry = PPStartPt.Y - ClipRect.Y

                    ' dest, destx, srcx and scry all equal the rounded manwayscale, so the
                    ' rectangle is square, 2 × manwayscale + 1 pixels wide and centred on
                    ' PPStartPt. Example: diameter 1000, scale 0.2 and start (300, 250) give
                    ' manwayscale 200 and a clip at X 100, Y 50 with width and height 401.
                    ClipRect.Height = (dest + scry) + 1
                    ClipRect.Width = (destx + srcx) + 1

                    ' *** calculate if mouse drag move is beyond the lenght of the manway
                    ' *** setting a boolean value to prevent seizure 
                    Dim MoveLewngth As Integer
                    ' MoveLewngth and MoveHeight are the absolute horizontal and vertical
                    ' distances of the cursor from PPStartPt, whatever the drag direction.
                    If e.X > PPStartPt.X Then
                        MoveLewngth = e.X - PPStartPt.X
                    Else
                        MoveLewngth = PPStartPt.X - e.X
                    End If
                    ' *** calculate if mouse drag move is beyond the w of the manway
                    ' *** setting a boolean value to prevent seizure 
                    Dim MoveHeight As Integer
                    If e.Y > PPStartPt.Y Then
                        MoveHeight = e.Y - PPStartPt.Y
                    Else
                        MoveHeight = PPStartPt.Y - e.Y
                    End If

                    ' A distance counts as exceeding only when strictly greater than manwayscale;
                    ' equal is still within the limit.
                    If MoveHeight > manwayscale Then
                        HeightExceeds = True
                    Else
                        HeightExceeds = False

                    End If

                    If MoveLewngth > manwayscale Then
                        LengthExceeds = True
                    Else
                        LengthExceeds = False
                    End If

                    ' Label129 and Label128 show the clip height, the scaled diameter and which
                    ' limit was passed; height is reported ahead of length when both apply.
                    Label129.Text = "Clipping.Height:" & CStr(ClipRect.Height) & vbNewLine & "ScaledManwayDiameter: " & CStr(manwayscale)
                    Label129.Update()

                    If HeightExceeds = True Then
                        DimensionExceeds = True
                        Label128.Text = "HeightExceeds"
                    Else
                        If LengthExceeds = True Then
                            Label128.Text = "LengthExceeds"
                        Else
                            Label128.Text = "False"
                        End If

                    End If

                    Label128.Update()
                    ' Cursor.Clip takes screen coordinates, so the clip is shifted by the
                    ' control's screen origin here and shifted back after drawing, which puts the
                    ' corner handles in client coordinates.
                    ClipRect.X = ClipRect.X + ScreenRect.X
                    ClipRect.Y = ClipRect.Y + ScreenRect.Y

                    ' *** ensure that the movement rectangle stay inside/outside the screen
                    Cursor.Clip = ClipRect

                    Dim PrevPatchDimension As New Rectangle
                    '*** get the rectangle for the drag pointer  
                    '*** dyanmically chage pointer but make sure that the pointer is in the Plate screen too 
                    If e.X > PPStartPt.X Then
                        PrevPatchDimension.Width = e.X - PPStartPt.X
                        PrevPatchDimension.X = PPStartPt.X
                    Else
                        PrevPatchDimension.Width = PPStartPt.X - e.X
                        PrevPatchDimension.X = e.X
                    End If

                    If e.Y > PPStartPt.Y Then
                        PrevPatchDimension.Height = e.Y - PPStartPt.Y
                        PrevPatchDimension.Y = PPStartPt.Y
                    Else
                        PrevPatchDimension.Y = e.Y
                        PrevPatchDimension.Height = PPStartPt.Y - e.Y
                    End If
                    ' *** display patch width and height
                    TextBox26.Text = Measure_Display(Convert.ToDouble(PrevPatchDimension.Width) / scale)
                    ' Both boxes show pixel sizes divided by scale, the same scale that turned the
                    ' manway diameter into pixels.
                    TextBox29.Text = Measure_Display(Convert.ToDouble(PrevPatchDimension.Height) / scale)
                    TextBox26.Update()
                    TextBox29.Update()

                    '*** draw the mini view of the drag pointer
                    PicGraphics.DrawImage(Common.CommonAttributes.PLATEBMP, PrevPatchRectangle, PrevPatchRectangle, GraphicsUnit.Pixel)

                    ' *** rectangle the drag pointer thu to reveal a vacuum  
                    PicGraphics.DrawRectangle(Pens.Black, PrevPatchDimension)

                    ClipRect.X = ClipRect.X - ScreenRect.X
                    ClipRect.Y = ClipRect.Y - ScreenRect.Y

                    '*** draw the top left edge handle and cicle 
                    PicGraphics.FillEllipse(Brushes.Red, ClipRect.X - 5, ClipRect.Y - 5, 10, 10)
                    '*** draw the edge 
                    PicGraphics.DrawEllipse(Pens.Black, ClipRect.X - 5, ClipRect.Y - 5, 10, 10)

                    '*** draw the Top Right edge handle and cicle 
                    PicGraphics.FillEllipse(Brushes.Red, ClipRect.X - 5 + ClipRect.Width, ClipRect.Y - 5, 10, 10)
                    '*** draw the edge 
                    PicGraphics.DrawEllipse(Pens.Black, ClipRect.X - 5 + ClipRect.Width, ClipRect.Y - 5, 10, 10)

                    '*** draw the Bottom Left edge handle and cicle 
                    PicGraphics.FillEllipse(Brushes.Red, ClipRect.X - 5, ClipRect.Y - 5 + ClipRect.Height, 10, 10)
                    '*** draw the edge 
                    PicGraphics.DrawEllipse(Pens.Black, ClipRect.X - 5, ClipRect.Y - 5 + ClipRect.Height, 10, 10)

                    '*** draw the Bottom Right edge handle and cicle 
                    PicGraphics.FillEllipse(Brushes.Red, ClipRect.X - 5 + ClipRect.Width, ClipRect.Y - 5 + ClipRect.Height, 10, 10)
                    '*** draw the edge 
                    PicGraphics.DrawEllipse(Pens.Black, ClipRect.X - 5 + ClipRect.Width, ClipRect.Y - 5 + ClipRect.Height, 10, 10)

                    ' *** draw the START POINT
                    PicGraphics.FillEllipse(Brushes.Blue, PPStartPt.X - 5, PPStartPt.Y - 5, 10, 10)
                    PicGraphics.DrawEllipse(Pens.Black, PPStartPt.X - 5, PPStartPt.Y - 5, 10, 10)
                    ' The graphics object was made with CreateGraphics for this move only, so it
                    ' is disposed once the outline, handles and start marker are drawn.
                    PicGraphics.Dispose()
                    ' The stored area is the outline grown by 4 pixels on each side, which the
                    ' next move repaints from PLATEBMP before drawing its own outline.
                    PrevPatchDimension.X = PrevPatchDimension.X + -4
                    PrevPatchDimension.Y = PrevPatchDimension.Y + -4
                    PrevPatchDimension.Width = PrevPatchDimension.Width + 8
                    PrevPatchDimension.Height = PrevPatchDimension.Height + 8
                    PrevPatchRectangle = PrevPatchDimension
                    PrevPatchMouse = e

                Else
                    ' In patch mode without the button pressed only the status text changes.
                    StatusBar1.Panels(0).Text = "outside Plate boundary"
                End If
                MouseMoveInProgress = False
                Exit Sub

            End If

            ' GetMaxDefect or GetMaxDefect_Annular runs on every handled move outside patch-sizing
            ' mode, before any patch move or view drag.
            If Common.CommonAtt.DrawAnnularPlate = True Then
                GetMaxDefect_Annular()
            Else
                GetMaxDefect()
            End If


            '' *** allow a patch edge to be drawn outside the parent Plateview 

            If Common.CommonAtt.DrawAnnularPlate = True Then
                ' A selected patch moves by the pixel change since the last handled move, divided
                ' by the view scale. Screen Y grows downward, so the annular view subtracts the
                ' change while the plate view adds it. Example: a 10 pixel move down at scale 0.5
                ' changes Y by 20, minus in the annular view and plus in the plate view.
                If PatchMove = True Then
                    Try


                        StatusBar1.Panels.Item(0).Text = "patch " & CStr(SelectedPatch)
                        Dim MoveX As Integer = e.X - prevPatchX
                        Dim MoveY As Integer = e.Y - prevPatchY

                        If CurrentRow <= 0 Then CurrentRow = 0
                        If CurrentPlate <= 0 Then CurrentPlate = 0

                        ' Resetting Image to the stored bitmap clears old patch drawings before
                        ' the moved patch is drawn again.
                        PictureBox3.Image = Common.CommonAttributes.PLATEBMP
                        PictureBox3.Update()

                        AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(SelectedPatch).X += MoveX / AnnularStruct.AnnPlate.PlateViewScale
                        AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(SelectedPatch).Y -= MoveY / AnnularStruct.AnnPlate.PlateViewScale

                        Dim PatchDrawer As New Patch
                        '*** Draw patches in the current plate 
                        Using PatchGraphics As Graphics = PictureBox3.CreateGraphics
                            ' The annular drawer takes CurrentRow and CurrentPlate as they are;
                            ' the plate branch below passes both minus one.
                            PatchDrawer.DrawSelectedPatches_Annular(PatchGraphics, CurrentRow, CurrentPlate, AnnularStruct.AnnPlate.PlateViewScale, SelectedPatch, True, False)
                        End Using

                        ' *** the object of this line is to set the movement to the positive child value when the object is sized 

                        Common.CommonAtt.PatchXMovement = e.X
                        ' prevPatchX and prevPatchY are updated only when the move succeeds; after
                        ' an exception the next move measures its change from the older point.
                        prevPatchX = e.X
                        prevPatchY = e.Y
                        MouseMoveInProgress = False

                        Exit Sub
                    Catch ex As Exception
                        ' Any failure while moving a patch falls through to the plate drag check
                        ' instead of ending the move.
                        GoTo CheckPlateDrag
                    End Try

                End If

            Else
                If PatchMove = True Then
                    Try


                        StatusBar1.Panels.Item(0).Text = "patch " & CStr(SelectedPatch)
                        Dim MoveX As Integer = e.X - prevPatchX
                        Dim MoveY As Integer = e.Y - prevPatchY

                        ' Row and plate are clamped at 0 and the arrays are then read at
                        ' CurrentRow - 1 and CurrentPlate - 1, so a value of 0 gives index -1,
                        ' which throws and goes to CheckPlateDrag.
                        If CurrentRow <= 0 Then CurrentRow = 0
                        If CurrentPlate <= 0 Then CurrentPlate = 0

                        PictureBox3.Image = Common.CommonAttributes.PLATEBMP
                        PictureBox3.Update()
                        TankData.Tank.Row(CurrentRow - 1).Plates(CurrentPlate - 1).PatchPlate(SelectedPatch).X += MoveX / SinglePlateStruct.PlateCoor.Scale
                        TankData.Tank.Row(CurrentRow - 1).Plates(CurrentPlate - 1).PatchPlate(SelectedPatch).Y += MoveY / SinglePlateStruct.PlateCoor.Scale

                        Dim PatchDrawer As New Patch
                        Using PatchGraphics As Graphics = PictureBox3.CreateGraphics
                            PatchDrawer.DrawSelectedPatches(PatchGraphics, CurrentRow - 1, CurrentPlate - 1, SinglePlateStruct.PlateCoor.Scale, SelectedPatch, True, False)
                        End Using

                        ' *** the object of this line is to set the movement to the positive child value when the object is sized 

                        Common.CommonAtt.PatchXMovement = e.X
                        prevPatchX = e.X
                        prevPatchY = e.Y
                        MouseMoveInProgress = False

                        Exit Sub
                    Catch ex As Exception
                        GoTo CheckPlateDrag
                    End Try

                End If

            End If

' Reached in sequence or from a failed patch move. A pressed plate drag pans the view; otherwise
' the move only updates coordinates, scales and labels.
CheckPlateDrag:
            '' *** allow plate to be dragged outside the screen 
            If PlateMouseDown = True Then

                ' With PlateMouseDown set but a button other than Left held, the view stays where
                ' it is and the move still ends below.
                If e.Button = Windows.Forms.MouseButtons.Left Then

                    If Common.CommonAtt.DrawAnnularPlate = True Then

                        Dim DrawA As New DrawAnnulars
                        ' The new view origin is its origin at press time plus the cursor offset
                        ' from the press point. Example: PrevAnnularViewX 40, press at plateMouseX
                        ' 100 and cursor at 130 give AnnularViewX 70.
                        Common.CommonAtt.AnnularViewX = Common.CommonAtt.PrevAnnularViewX + e.X - plateMouseX
                        Common.CommonAtt.AnnularViewY = Common.CommonAtt.PrevAnnularViewY + e.Y - plateMouseY

                        DrawA.DrawMovePath(PictureBox3)



                        PictureBox3.Update()
                        DrawA.DrawHScale(HorScaleBox)
                        DrawA.DrawVScale(VerScaleBox)

                        HorScaleBox.Update()
                        VerScaleBox.Update()
                        HorScaleBox.Update()
                        VerScaleBox.Update()
                        Panel40.Update()
                        MouseMoveInProgress = False

                        Exit Sub

                    Else

                        ' In the plate view the pan goes to MovePlate and is drawn by DrawMovePath
                        ' with the offset from the press point; in 3D view nothing is moved or
                        ' drawn.
                        Common.CommonAtt.Pic3Mouse = e
                        If _3dView = False Then
                            Dim a2dMove As New a2DPlate
                            a2dMove.MovePlate(e)

                            Dim DrawP As New DrawPlate
                            DrawP.DrawMovePath(PictureBox3, e.X - plateMouseX, e.Y - plateMouseY)
                        End If
                    End If

                End If
                MouseMoveInProgress = False
                Exit Sub
            Else
                If _3dView = False Then
                    If Common.CommonAtt.DrawAnnularPlate = True Then
                        Dim DrawA As New DrawAnnulars
                        DrawA.DrawHScale(HorScaleBox, e.X)
                        DrawA.DrawVScale(VerScaleBox, e.Y)
                        HorScaleBox.Update()
                        VerScaleBox.Update()

                        ' Any failure in this readout is ignored, leaving the labels and status
                        ' text as they were.
                        Try

                            Panel40.Visible = True
                            Dim Conatt As New AnnularStruct
                            ' The value stored in X is measured from the inner left edge, except
                            ' for PlateRef 3, where it is measured leftward from the inner right
                            ' edge. Example: innerLeft 50, innerRight 450, scale 0.5 and cursor at
                            ' 150 give 200 for case 2 and 600 for case 3.
                            Select Case SinglePlateStruct.PlateCoor.PlateRef
                                Case 2
                                    X = Round(e.X / AnnularStruct.AnnPlate.PlateViewScale - AnnularStruct.AnnPlate.innerLeft / AnnularStruct.AnnPlate.PlateViewScale, 2)
                                    StatusBar1.Panels(0).Text = "From plate reference, X: " & Measure_Display(CDbl(Round(X, Common.CommonAtt.dp))) & Common.CommonAtt.UnitTxt &
                               ",  Y: " & Measure_Display(Round((Common.CommonAtt.AnnDefectOrigin.Y - e.Y) / AnnularStruct.AnnPlate.PlateViewScale, Common.CommonAtt.dp)) & Common.CommonAtt.UnitTxt
                                    ' Label117 takes its value from AnnDefectOrigin.X in case 2
                                    ' and the default case but from the reference value in case 3;
                                    ' Y everywhere is AnnDefectOrigin.Y minus the cursor Y over
                                    ' the scale, so it grows upward.
                                    Label117.Text = Measure_Display(Round((e.X - Common.CommonAtt.AnnDefectOrigin.X) / AnnularStruct.AnnPlate.PlateViewScale, Common.CommonAtt.dp))


                                Case 3
                                    X = -Round(e.X / AnnularStruct.AnnPlate.PlateViewScale - AnnularStruct.AnnPlate.innerLeft / AnnularStruct.AnnPlate.PlateViewScale - (AnnularStruct.AnnPlate.innerRight - AnnularStruct.AnnPlate.innerLeft) / AnnularStruct.AnnPlate.PlateViewScale, 2)
                                    StatusBar1.Panels(0).Text = "From plate reference, X: " & Measure_Display(CDbl(Round(X, Common.CommonAtt.dp))) & Common.CommonAtt.UnitTxt &
                               ",  Y: " & Measure_Display(Round((Common.CommonAtt.AnnDefectOrigin.Y - e.Y) / AnnularStruct.AnnPlate.PlateViewScale, Common.CommonAtt.dp)) & Common.CommonAtt.UnitTxt
                                    Label117.Text = Measure_Display(CDbl(Round(X, Common.CommonAtt.dp)))

                                Case Else
                                    X = Round(e.X / AnnularStruct.AnnPlate.PlateViewScale - AnnularStruct.AnnPlate.innerLeft / AnnularStruct.AnnPlate.PlateViewScale, 2)
                                    StatusBar1.Panels(0).Text = "From plate reference, X: " & Measure_Display(CDbl(Round(X, Common.CommonAtt.dp))) & Common.CommonAtt.UnitTxt &
                               ",  Y: " & Measure_Display(Round((Common.CommonAtt.AnnDefectOrigin.Y - e.Y) / AnnularStruct.AnnPlate.PlateViewScale, Common.CommonAtt.dp)) & Common.CommonAtt.UnitTxt
                                    Label117.Text = Measure_Display(Round((e.X - Common.CommonAtt.AnnDefectOrigin.X) / AnnularStruct.AnnPlate.PlateViewScale, Common.CommonAtt.dp))


                            End Select
                            Label118.Text = Measure_Display(Round((Common.CommonAtt.AnnDefectOrigin.Y - e.Y) / AnnularStruct.AnnPlate.PlateViewScale, Common.CommonAtt.dp))
                            Label117.Update()
                            Label118.Update()
                        Catch ex As Exception

                        End Try

                    Else
                        Dim DrawP As New DrawPlate

                        ' *** code added here to prevent label text to go to zer while the cure moves accross the screen 
                        If e.X >= SinglePlateStruct.PlateCoor.PlateDimens.Left Then
                            If e.X <= SinglePlateStruct.PlateCoor.PlateDimens.Right Then
                                Label37.Text = Measure_Display(CDbl(PlateXPos(e)))

                            Else
                                Label37.Text = "0"
                            End If
                        Else
                            Label37.Text = "0"
                        End If

                        ' The scales follow the cursor only while Y is within the plate; below the
                        ' bottom they are redrawn without a marker, and above the top they are not
                        ' redrawn at all.
                        If e.Y >= SinglePlateStruct.PlateCoor.PlateDimens.Top Then
                            If e.Y <= SinglePlateStruct.PlateCoor.PlateDimens.Bottom Then
                                Label38.Text = Measure_Display(CDbl(PlateYPos(e)))
                                DrawP.DrawHScale(HorScaleBox, e.X)
                                DrawP.DrawVScale(VerScaleBox, e.Y)

                                HorScaleBox.Update()
                                VerScaleBox.Update()
                            Else
                                Label38.Text = "0"
                                DrawP.DrawHScale(HorScaleBox)
                                DrawP.DrawVScale(VerScaleBox)

                                HorScaleBox.Update()
                                VerScaleBox.Update()
                            End If


                        Else
                            Label38.Text = "0"
                        End If

                        ' The status bar reads PlateMouseX and PlateMouseY from CommonAtt rather
                        ' than from e.
                        StatusBar1.Panels(0).Text = "From plate reference, X: " & Measure_Display(CDbl(Common.CommonAtt.PlateMouseX)) & Common.CommonAtt.UnitTxt &
                           ",  Y: " & Measure_Display(CDbl(Common.CommonAtt.PlateMouseY)) & Common.CommonAtt.UnitTxt


                    End If
                End If

                If e.Button = MouseButtons.None Then
                    ' Waits at most one millisecond for the label thread; if it has not finished,
                    ' it keeps running alongside the rest of the handler.
                    displayLabels.Join(1)
                End If

                ' The polygon lookups leave their text in LabelText_PlateView; a non-empty text is
                ' drawn beside the cursor in Label113 and ends the move.
                If Common.CommonAtt.DrawAnnularPlate = True Then
                    ShowPolygonLossOnAnnularView(e, Common.CommonAtt.AnnularIndex, AnnularStruct.AnnPlate.PlateViewScale, False)
                    MouseMoveInProgress = False

                    If Common.CommonAtt.LabelText_PlateView <> "" Then

                        DrawLabel(PictureBox3, Label113, Common.CommonAtt.LabelText_PlateView, New Point(e.X, e.Y), Form1.MouseType.Cross)
                        Label113.BringToFront()
                        Label113.Visible = True
                        Label113.Update()

                        Exit Sub
                    End If
                Else
                    ShowPolygonLossOnPlateView(e, CurrentRow - 1, CurrentPlate - 1, SinglePlateStruct.PlateCoor.Scale, False)

                    MouseMoveInProgress = False
                    If Common.CommonAtt.LabelText_PlateView <> "" Then


                        DrawLabel(PictureBox3, Label113, Common.CommonAtt.LabelText_PlateView, New Point(e.X, e.Y), Form1.MouseType.Cross)
                        Label113.BringToFront()
                        Label113.Visible = True
                        Label113.Update()


                        Exit Sub
                    End If

                End If

                ' Without polygon text, a non-empty LabelText_PlateView_NotMessage is shown in
                ' Label66 instead; otherwise Label66 is hidden.
                Label113.Visible = False
                If Common.CommonAtt.LabelText_PlateView_NotMessage <> "" Then

                    DrawLabel(PictureBox3, Label66, Common.CommonAtt.LabelText_PlateView_NotMessage, New Point(e.X, e.Y), Form1.MouseType.Cross)
                    Label66.BringToFront()
                    Label66.Visible = True
                    Label66.Update()

                    Exit Sub
                Else
                    Common.CommonAtt.LabelText_PlateView_NotMessage = ""
                    Label66.Visible = False


                    MouseMoveInProgress = False
                End If

            End If
        End If


    End Sub


    ''' <summary>
    ''' Shows or hides Label191 for the defect held in CurrentDefectInformation. It hides the label
    ''' when the maximum loss is outside MinLossThreshold to MaxLossThreshold, and builds the text
    ''' only when the cursor is inside PictureBox3 and the maximum is non-zero. Every path refreshes
    ''' PictureBox10 when IsEditPlate is set, else PictureBox3.
    ''' </summary>
    Public Sub ShowDefectInformation(ByRef e As MouseEventArgs, ByRef IsEditPlate As Boolean)
        Dim defLabelTxt As String

        ' The range test is inclusive at both ends; a maximum equal to either threshold still gets
        ' a label.
        If Common.CommonAtt.CurrentDefectInformation.Max < Common.CommonAtt.MinLossThreshold Or Common.CommonAtt.CurrentDefectInformation.Max > Common.CommonAtt.MaxLossThreshold Then

            Label191.Visible = False
            Label191.Update()
            If IsEditPlate = True Then
                PictureBox10.Update()
            Else
                PictureBox3.Update()
            End If
            Exit Sub
        End If

        ' The bounds use PictureBox3's size even when the edit view is the target, and exclude 0
        ' and the full width and height.
        If (e.X > 0 And e.Y > 0) And (e.X < PictureBox3.Width And e.Y < PictureBox3.Height) Then
            Dim pt As New Point(e.X, e.Y)

            If Common.CommonAtt.CurrentDefectInformation.Max <> 0 Then
                ' Width and length are shown as the rectangle's width plus 2 and height minus 3.
                ' Example: a 40 by 30 rectangle shows as 42 and 27.
                defLabelTxt = " Maximum Loss: " & Common.CommonAtt.CurrentDefectInformation.Max.ToString & " %" &
                    vbNewLine & " Width  (X): " & Measure_Display(Math.Round(Common.CommonAtt.CurrentDefectInformation.Rect.Width + 2, Common.CommonAtt.dp)).ToString & " " & Common.CommonAtt.UnitTxt &
                    vbNewLine & " Length (Y): " & Measure_Display(Math.Round(Common.CommonAtt.CurrentDefectInformation.Rect.Height - 3, Common.CommonAtt.dp)).ToString & " " & Common.CommonAtt.UnitTxt & vbNewLine

                ResetLabelLockout = True
                ' The same text goes to both the plate and edit label fields and to Label197, so
                ' either view can redraw it later.
                Common.CommonAtt.LabelText_PlateView = defLabelTxt
                Common.CommonAtt.LabelText_EditPlateView = Common.CommonAtt.LabelText_PlateView
                Label197.Text = defLabelTxt
                If IsEditPlate = True Then
                    DrawLabel(PictureBox10, Label191, Common.CommonAtt.LabelText_EditPlateView, New Point(e.X, e.Y), Form1.MouseType.Cross)
                Else
                    DrawLabel(PictureBox3, Label191, Common.CommonAtt.LabelText_PlateView, New Point(e.X, e.Y), Form1.MouseType.Cross)
                End If

                If IsEditPlate = True Then
                    PictureBox10.Update()
                Else
                    PictureBox3.Update()
                End If
                Label191.Visible = True
                Label191.Update()
            Else

                ' A zero maximum clears both label texts and hides the label.
                Common.CommonAtt.LabelText_PlateView = ""
                Common.CommonAtt.LabelText_EditPlateView = ""
                Label191.Visible = False
                Label191.Update()
                If IsEditPlate = True Then
                    PictureBox10.Update()
                Else
                    PictureBox3.Update()
                End If
            End If

        Else
            ' Outside the control only the edit text is cleared; Label191 keeps its current
            ' visibility.
            Common.CommonAtt.LabelText_EditPlateView = ""
            If IsEditPlate = True Then
                PictureBox10.Update()
            Else
                PictureBox3.Update()
            End If
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Asks CheckPoly which polygon of the annular plate lies under the cursor, 0 meaning none, and
    ''' leaves that polygon's loss and type in LabelText_PlateView for the caller to draw. The
    ''' polygons are read at CommonAtt.AnnularIndex; the caller passes that same index as
    ''' AnnularIndex, so CheckPoly and the lookup agree.
    ''' </summary>
    Private Sub ShowPolygonLossOnAnnularView(ByVal e As MouseEventArgs, ByVal AnnularIndex As Integer, ByVal Scale As Double, ByVal IsEditPlate As Boolean)

        Dim PolygonIndex As Integer = CheckPoly(e.X, e.Y, AnnularIndex, Scale, Common.CommonAtt.AnnDefectOrigin)

        ' A miss hides Label113 and clears the text, so the caller draws no polygon label for this
        ' move.
        If PolygonIndex = 0 Then
            PreviousAnnularIndex = 0
            Label113.Visible = False
            Common.CommonAtt.LabelText_PlateView = ""
            Exit Sub
        End If

        ' With no polygon array loaded, the label text is left as it was.
        If TankData.Tank.Annular.r(Common.CommonAtt.AnnularIndex).Poly Is Nothing Then
        Else
            Dim PolygonText As String = (TankData.Tank.Annular.r(Common.CommonAtt.AnnularIndex).Poly(PolygonIndex).Loss.ToString) & " %" & vbNewLine
            PolygonText = PolygonText & TankData.Tank.Annular.r(Common.CommonAtt.AnnularIndex).Poly(PolygonIndex).Type

            ' A miss leaves the method above, so a result of 0 never reaches this test.
            If PolygonIndex <> PreviousAnnularIndex Then
                ' The cursor position is kept with the text in NotCommentMessage.
                Common.CommonAtt.NotCommentMessage.Position.X = e.X
                Common.CommonAtt.NotCommentMessage.Position.Y = e.Y
                Common.CommonAtt.LabelText_PlateView = PolygonText
            End If
        End If

    End Sub


    ''' <summary>
    ''' Asks CheckPoly_Plate for the polygon under the cursor and builds loss and type text from
    ''' DefectPoly(0) of the plate. In edit mode it reads EditRow and EditPlate instead of the
    ''' passed indices and writes LabelText_EditPlateView; otherwise it writes LabelText_PlateView.
    ''' Any exception, such as an index outside the arrays, is swallowed and leaves the texts
    ''' unchanged.
    ''' </summary>
    Private Sub ShowPolygonLossOnPlateView(ByVal e As MouseEventArgs, ByVal RowIndex As Integer, ByVal PlateIndex As Integer, ByVal Scale As Double, ByVal IsEditPlate As Boolean)
        Try


            Dim PolygonIndex As Integer = CheckPoly_Plate(e.X, e.Y, RowIndex, PlateIndex, Scale, IsEditPlate)

            ' 0 means no polygon: Label113 is hidden and the plate text is cleared, even in edit
            ' mode.
            If PolygonIndex = 0 Then
                Label113.Visible = False
                Common.CommonAtt.LabelText_PlateView = ""
                Exit Sub
            Else

                If IsEditPlate = True Then
                    ' Negative results are skipped in edit mode only; the plate branch reads any
                    ' non-zero index, and an out-of-range one ends in the Catch.
                    If PolygonIndex > 0 Then
                        Dim PolygonText As String = (TankData.Tank.Row(EditRow).Plates(EditPlate).DefectPoly(0).Poly(PolygonIndex).Loss.ToString) & " %" & vbNewLine
                        PolygonText = PolygonText & TankData.Tank.Row(EditRow).Plates(EditPlate).DefectPoly(0).Poly(PolygonIndex).Type.ToString()

                        Common.CommonAtt.LabelText_EditPlateView = PolygonText
                        ' PreviousPlateIndex is recorded only for edit-mode hits.
                        PreviousPlateIndex = PolygonIndex
                    End If
                Else
                    Dim PolygonText As String = (TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectPoly(0).Poly(PolygonIndex).Loss.ToString) & " %" & vbNewLine
                    PolygonText = PolygonText & TankData.Tank.Row(RowIndex).Plates(PlateIndex).DefectPoly(0).Poly(PolygonIndex).Type

                    Common.CommonAtt.LabelText_PlateView = PolygonText

                End If

            End If
        Catch ex As Exception
        End Try


    End Sub


End Class
