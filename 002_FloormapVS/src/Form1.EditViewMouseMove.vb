' Handles mouse work on the plate edit view, PictureBox10. A middle drag, or a left drag while
' either area-of-defects flag is set, draws a rubber-band selection rectangle and records its
' corners in pixels and in EditData coordinates; otherwise a left drag pans the view by adding up
' offsets. On hover, the polygon under the cursor is looked up and its loss and type are shown in
' a floating label through DrawLabel. MouseDown must run before a drag because it seeds the
' anchor, the previous rectangle and the pan reference point. SetupUTProveUpContextMenu swaps two
' groups of context menu items.
Imports System.Math
Imports System.Drawing.Drawing2D
Imports Newtonsoft
Imports System.Runtime.Serialization.Formatters.Binary
Imports MilaBex
Imports System.Threading
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When True, MouseMove skips panning, and in annular mode it also skips the hover lookup.
    ''' </summary>
    Dim addPicture As Boolean
    ''' <summary>
    ''' Last MouseMove event that moved farther than tolerance; it is Nothing until the first
    ''' listening move, which seeds it with itself so the first distance is zero.
    ''' </summary>
    Dim lastpoint As MouseEventArgs
    ''' <summary>
    ''' Pixel distance below which a buttonless move in listening mode only restarts
    ''' TimerEditPlateView.
    ''' </summary>
    Dim tolerance As Integer

    ''' <summary>
    ''' Set by a left MouseDown unless both SingleDefect and NewPolygon are True; it gates panning
    ''' in MouseMove.
    ''' </summary>
    Dim EditMouseDown As Boolean
    ''' <summary>
    ''' Pan reference point, moved to the cursor after each delta so that only the step since the
    ''' previous event is added.
    ''' </summary>
    Dim CurrEditMouseX As Integer
    Dim CurrEditMouseY As Integer


    ''' <summary>
    ''' Total drag since MouseDown, reset to zero there and grown by the same deltas as the edit
    ''' offsets.
    ''' </summary>
    Dim pathChangeMouseX As Integer
    Dim pathChangeMouseY As Integer
    Dim StringSize As SizeF
    ''' <summary>
    ''' Kept between DrawLabel calls and disposed before a new one is created.
    ''' </summary>
    Dim g_DrawLabel As Graphics

    ''' <summary>
    ''' DrawLabel clears this flag and sets LabelLockout each time it shows a label.
    ''' </summary>
    Dim ResetLabelLockout As Boolean
    Dim LabelLockout As Boolean

    Friend WithEvents MenuItem75 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem

    Private Sub PictureBox10_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBox10.MouseDown
        Try
            ' And binds tighter than Or, so this reads Middle Or ((SurfaceOrigin_AreaOfDefects Or
            ' DeleteAreaOfDefects) And Left): the middle button always starts a selection, the
            ' left one only in an area-of-defects mode.
            If e.Button = Windows.Forms.MouseButtons.Middle Or (SurfaceOrigin_AreaOfDefects Or DeleteAreaOfDefects) And e.Button = Windows.Forms.MouseButtons.Left Then
                Dim EditData As New EditData
                EditMouse = e
                ' EditMouse is assigned first so the tracking call sees this event; its results
                ' come back in XEditCoor and YEditCoor.
                Call EditData.EditDefectMouseTrack()

                DefectSelectionPoint_StartMM.X = EditData.XEditCoor
                DefectSelectionPoint_StartMM.Y = EditData.YEditCoor

                DefectSelectionPoint_StartForDrawing.X = e.X
                DefectSelectionPoint_StartForDrawing.Y = e.Y

                ' The initial point is the fixed anchor; MouseMove reorders the Start and End
                ' points around it, but this one never moves during the drag.
                DefectSelectionPoint_InitialForDrawing.X = e.X
                DefectSelectionPoint_InitialForDrawing.Y = e.Y

                ' Starts as a 1 by 1 rectangle so that the first erase in MouseMove repaints only
                ' the pixel under the cursor.
                DefectSelectionRect.X = e.X
                DefectSelectionRect.Y = e.Y
                DefectSelectionRect.Width = 1
                DefectSelectionRect.Height = 1

                DefectSelectionRect_Prev = DefectSelectionRect


                ' Returning here keeps a selection gesture from also starting a pan.
                Exit Sub
            ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
                '-----------------------------------
                ' Mouse move when annular plate
                If Not SingleDefect Or Not NewPolygon Then
                    EditMouseDown = True
                    CurrEditMouseX = e.X
                    CurrEditMouseY = e.Y
                    pathChangeMouseX = 0
                    pathChangeMouseY = 0
                End If ' of if not singledefect
            End If
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Hides Label191 whenever the cursor enters the edit view.
    ''' </summary>
    Private Sub PictureBox10_MouseEnter(sender As Object, e As System.EventArgs) Handles PictureBox10.MouseEnter
        Label191.Visible = False
    End Sub


    Private Sub PictureBox10_MouseLeave(sender As Object, e As System.EventArgs) Handles PictureBox10.MouseLeave
    End Sub

    ''' <summary>
    ''' Fires only once the mouse has rested, because MouseMove keeps stopping or restarting this
    ''' timer.
    ''' </summary>
    Private Sub TimerEditPlateView_Tick(sender As System.Object, e As System.EventArgs) Handles TimerEditPlateView.Tick
        Call MouseOverBlobEditThread()
    End Sub

    Private Sub PictureBox10_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox10.MouseMove

        Try
            ' Stored so that the hover handling run by the timer can read the latest position.
            CurrentMousePosForBlob = e
            If listening And e.Button = Windows.Forms.MouseButtons.None Then
                Dim currentPoint As New Point(CurrentMousePosForBlob.X, CurrentMousePosForBlob.Y)

                ' if we got a single event, then the last event should be "nothing",
                ' This way, we can use this in union with the points...
                If (IsNothing(lastpoint)) Then
                    lastpoint = e
                End If
                Dim lastPoint2 As New Point(lastpoint.X, lastpoint.Y)

                ' A small move restarts the timer countdown (Stop then Start) and skips all other
                ' work, including the label update.
                If VectorDistance2D(currentPoint, lastPoint2) < tolerance Then
                    TimerEditPlateView.Stop()
                    TimerEditPlateView.Start()
                    Exit Sub
                Else
                    ' lastpoint advances only on larger moves, so slow drift adds up until it
                    ' passes tolerance.
                    lastpoint = e
                End If
            End If
            ' Any move with a button held, or outside listening mode, stops the timer; only the
            ' branch above starts it again.
            TimerEditPlateView.Stop()

            Dim EditData As New EditData
            EditMouse = e
            Call EditData.EditDefectMouseTrack()
            If e.Button = Windows.Forms.MouseButtons.Middle Or (SurfaceOrigin_AreaOfDefects Or DeleteAreaOfDefects) And e.Button = Windows.Forms.MouseButtons.Left Then
                DefectSelectionPoint_EndMM.X = EditData.XEditCoor
                DefectSelectionPoint_EndMM.Y = EditData.YEditCoor

                ' Each axis is ordered so Start holds the smaller value. For example, anchor
                ' (100,100) and cursor (60,130) give Start (60,100), End (100,130) and a rectangle
                ' of (60,100,40,30).
                If e.X <= DefectSelectionPoint_InitialForDrawing.X Then
                    DefectSelectionPoint_EndForDrawing.X = DefectSelectionPoint_InitialForDrawing.X
                    DefectSelectionPoint_StartForDrawing.X = e.X
                Else
                    DefectSelectionPoint_EndForDrawing.X = e.X
                    DefectSelectionPoint_StartForDrawing.X = DefectSelectionPoint_InitialForDrawing.X
                End If

                If e.Y <= DefectSelectionPoint_InitialForDrawing.Y Then
                    DefectSelectionPoint_EndForDrawing.Y = DefectSelectionPoint_InitialForDrawing.Y
                    DefectSelectionPoint_StartForDrawing.Y = e.Y
                Else
                    DefectSelectionPoint_EndForDrawing.Y = e.Y
                    DefectSelectionPoint_StartForDrawing.Y = DefectSelectionPoint_InitialForDrawing.Y
                End If

                DefectSelectionRect.Width = Math.Abs(DefectSelectionPoint_EndForDrawing.X - DefectSelectionPoint_StartForDrawing.X)
                DefectSelectionRect.Height = Math.Abs(DefectSelectionPoint_EndForDrawing.Y - DefectSelectionPoint_StartForDrawing.Y)
                DefectSelectionRect.X = DefectSelectionPoint_StartForDrawing.X
                DefectSelectionRect.Y = DefectSelectionPoint_StartForDrawing.Y

                Dim EditPlateGraph As New System.Drawing.Drawing2D.GraphicsPath
                EditPlateGraph.AddRectangle(DefectSelectionRect)

                ' Erase old selection rect
                '===========================
                Dim GR As Graphics = PictureBox10.CreateGraphics

                'Draw EditPlate
                GR.DrawImage(EDITPLATEBMP, DefectSelectionRect_Prev, DefectSelectionRect_Prev, GraphicsUnit.Pixel)

                'DRAW NEW PLATE 
                GR.DrawRectangle(Pens.Black, DefectSelectionRect)
                ' The old outline was erased by copying the matching area of EDITPLATEBMP back
                ' over the previous rectangle, and the new one was drawn straight onto the screen;
                ' the Graphics is created per event, so it is released here.
                GR.Dispose()

                ' ====================================
                DefectSelectionRect_Prev = DefectSelectionRect
                ' DrawRectangle covers Width+1 by Height+1 pixels, so the stored region is grown
                ' by one; without this, the right and bottom edges of the old outline would be
                ' left behind.
                DefectSelectionRect_Prev.Width += 1
                DefectSelectionRect_Prev.Height += 1
            End If


            '-----------------------------------
            ' Mouse move when annular plate
            '-----------------------------------
            If CommonAtt.DrawAnnularPlate = True Then
                If addPicture = False Then
                    Dim AnnularStruct As New AnnularStruct
                    If Not NewPolygon Then
                        Try
                            'row, polygon, scale, coordinatesystem, darwretangle)
                            Dim PolygonIndex As Integer = CheckPoly(e.X, e.Y, AnnularIndex, AnnularStruct.AnnPlate.PlateViewScale, AnnDefectOrigin)
                            ' Only an index above zero counts as a hit; the label text is the loss
                            ' percentage, a line break, then the polygon type.
                            If PolygonIndex > 0 Then
                                Dim Text As String = TankData.Tank.Annular.r(AnnularIndex).Poly(PolygonIndex).Loss.ToString & " %" & vbCrLf
                                Text = Text & TankData.Tank.Annular.r(AnnularIndex).Poly(PolygonIndex).Type

                                Dim position As New Point(e.X, e.Y)
                                LabelText_EditPlateView = Text
                            Else
                                ' Clearing the text makes the end of this handler hide Label66.
                                Label113.Visible = False
                                LabelText_EditPlateView = ""
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                    ' Annular panning needs both SingleDefect and NewPolygon to be False, a
                    ' stricter test than MouseDown's Or.
                    If EditMouseDown = True Then
                        If Not SingleDefect And Not NewPolygon Then
                            Dim DrawAnnulars As New DrawAnnulars
                            ' Example: with the reference at (100,50) and the cursor at (110,45),
                            ' EditOffsetX grows by 10 and EditOffsety by -5, then the reference
                            ' becomes (110,45).
                            EditOffsetX += e.X - CurrEditMouseX
                            EditOffsety += e.Y - CurrEditMouseY

                            pathChangeMouseX += e.X - CurrEditMouseX
                            pathChangeMouseY += e.Y - CurrEditMouseY

                            CurrEditMouseX = e.X
                            CurrEditMouseY = e.Y
                            ' Redraw the plate with current changes
                            PictureBox10.Image = DrawAnnulars.DrawAnnular(PictureBox10, TrackBar22.Value / 10, AnnularIndex, True, False).Clone
                            Dim GP As Graphics = PictureBox10.CreateGraphics
                            GP.DrawImage(PictureBox10.Image, 0, 0)
                            GP.Flush()
                            GP.Dispose()
                        End If ' of not singledefect
                    End If
                End If
            Else
                If Not NewPolygon Then
                    Try
                        Dim DrawPlate As New DrawPlate
                        'row, polygon, scale, coordinatesystem, darwretangle)
                        Dim PolygonIndex As Integer = DrawPlate.CheckPolygon(e.X, e.Y, EditRow, EditPlate, SinglePlateStruct.EditPlate.Scale, True)
                        If PolygonIndex > 0 Then
                            Dim Text As String = TankData.Tank.Row(EditRow).Plates(EditPlate).DefectPoly(0).Poly(PolygonIndex).Loss.ToString & " %" & vbCrLf
                            Text = Text & TankData.Tank.Row(EditRow).Plates(EditPlate).DefectPoly(0).Poly(PolygonIndex).Type
                            Dim position As New Point(e.X, e.Y)
                            LabelText_EditPlateView = Text
                        Else
                            Label113.Visible = False
                            LabelText_EditPlateView = ""
                        End If
                    Catch ex As Exception
                    End Try

                    ' In plain-plate mode the offsets only add up here; nothing is redrawn in this
                    ' handler.
                    If addPicture = False And EditMouseDown = True Then
                        EditOffsetX += e.X - CurrEditMouseX
                        EditOffsety += e.Y - CurrEditMouseY

                        pathChangeMouseX += e.X - CurrEditMouseX
                        pathChangeMouseY += e.Y - CurrEditMouseY

                        CurrEditMouseX = e.X
                        CurrEditMouseY = e.Y
                    End If
                End If ' It is a polygon
            End If 'if annular plate
            If LabelText_EditPlateView <> "" Then
                Call DrawLabel(PictureBox10, Label66, LabelText_EditPlateView, New Point(e.X, e.Y), MouseType.Cross)
            Else
                Label66.Visible = False
                LabelText_EditPlateView = ""
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sizes the label to the measured text plus 3 pixels and places it 5 pixels right of and below
    ''' the cursor. The cursor is shifted by the picture box's Left and Top, so a box at (20,30) and
    ''' a cursor at (100,40) put the label at Left 125, Top 75.
    ''' </summary>
    Public Sub DrawLabel(ByRef ParentPictureBox As PictureBox, ByRef Label As Label, ByVal text As String, ByVal position As Point, MouseType As MouseType)
        Try
            Dim XOffset As Integer = 5
            Dim YOffset As Integer = 5
            If g_DrawLabel IsNot Nothing Then g_DrawLabel.Dispose()
            g_DrawLabel = ParentPictureBox.CreateGraphics()
            StringSize = g_DrawLabel.MeasureString(text, Label.Font)
            ' Text that measures zero wide leaves the label unchanged.
            If StringSize.Width = 0 Then Exit Sub
            Label.Width = StringSize.Width + 3
            Label.Height = StringSize.Height + 3
            Label.Text = text
            Label.Top = ParentPictureBox.Top + position.Y + YOffset
            Label.Left = ParentPictureBox.Left + position.X + XOffset
            Label.Visible = True
            Label.BringToFront()

            ResetLabelLockout = False
            LabelLockout = True

            ' Both controls are repainted at once instead of waiting for the message loop.
            Label.Update()
            ParentPictureBox.Update()
        Catch ex As Exception
        End Try
    End Sub



    ''' <summary>
    ''' True shows the status items (88, 89, 90 to 94, 102) and hides all the others listed; False
    ''' does the reverse.
    ''' </summary>
    Private Sub SetupUTProveUpContextMenu(SetTrue As Boolean)

        'status menues
        MenuItem88.Visible = SetTrue
        MenuItem89.Visible = SetTrue

        MenuItem92.Visible = SetTrue
        MenuItem94.Visible = SetTrue

        MenuItem90.Visible = SetTrue
        MenuItem91.Visible = SetTrue
        MenuItem93.Visible = SetTrue

        MenuItem102.Visible = SetTrue

        'Other menues
        MenuItem84.Visible = Not SetTrue
        MenuItem85.Visible = Not SetTrue
        MenuItem86.Visible = Not SetTrue
        MenuItem87.Visible = Not SetTrue

        MenuItem14.Visible = Not SetTrue
        MenuItem15.Visible = Not SetTrue
        MenuItem16.Visible = Not SetTrue

        MenuItem47.Visible = Not SetTrue
        MenuItem48.Visible = Not SetTrue
        MenuItem49.Visible = Not SetTrue

        MenuItem51.Visible = Not SetTrue
        MenuItem52.Visible = Not SetTrue

        MenuItem55.Visible = Not SetTrue
        MenuItem56.Visible = Not SetTrue
        MenuItem57.Visible = Not SetTrue

        MenuItem75.Visible = Not SetTrue

    End Sub

End Class
