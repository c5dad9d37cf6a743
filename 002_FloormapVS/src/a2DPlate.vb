''' <summary>
''' Drives the single-plate view drawn in PictureBox3. It loads and zooms the plate, pans it by
''' dragging, and hit-tests the mouse against transverse, longitudinal and annular track rectangles
''' and their defect and note rectangles, then writes what it finds into the parent form's labels.
''' The drawn geometry comes from the shared SinglePlateStruct.PlateCoor (tracks, transverse tracks,
''' plate bounds, scale, scroll offsets), and the descriptive data comes from TankData at the same
''' 1-based row, plate, track and defect positions. GetMousePosition must store the mouse event in
''' CommonAtt.Pic3Mouse before TrackMouseMove runs, because both hover searches read the event from
''' there. MovePlate needs Form1.plateMouseX/Y to hold the previous mouse position, and it refreshes
''' them itself after every pan.
''' </summary>
Public Class a2DPlate
    Shared PrevZoomRect As System.Drawing.Rectangle
    Private messageTemp As String
    ''' <summary>
    ''' Bounds of the track being tested in TrackMouseMove, with the axes swapped when the plate
    ''' orientation is "H"; they are reset to 0 at the start of every call.
    ''' </summary>
    Private TrackLeft As Double
    Private TrackRight As Double
    Private TrackTop As Double
    Private TrackBottom As Double
    ''' <summary>
    ''' Mouse coordinates that go with the swapped or unswapped track bounds: MousePos takes e.Y for
    ''' "H" plates and e.X otherwise, and MousePos2 takes the other axis.
    ''' </summary>
    Private MousePos, MousePos2 As Double
    ''' <summary>
    ''' Set when a transverse defect with an in-threshold loss of at most 100 is found; the
    ''' longitudinal pass then keeps the transverse result in the labels instead of clearing them.
    ''' </summary>
    Private FoundTrans As Boolean
    ''' <summary>
    ''' Set when a longitudinal defect is accepted; TrackMouseMove only finishes the label update
    ''' and exits once this is True.
    ''' </summary>
    Private FoundLossTrack As Boolean
    ''' <summary>
    ''' Loss of the accepted transverse defect, kept as an Integer so that a longitudinal defect
    ''' replaces it only when its loss is strictly greater.
    ''' </summary>
    Private FoundLoss As Integer

    ''' <summary>
    ''' False while TrackMouseMove is searching; every Exit Sub in it and its final line set it back
    ''' to True, so callers can tell the label update has finished.
    ''' </summary>
    Public TrackMouseMoveComplete As Boolean

    ''' <summary>
    ''' Used to turn the nominal thickness and a loss percentage into the figure shown before " mm
    ''' of " in Label149.
    ''' </summary>
    Dim thick As New Thickness_calc

    Dim DR As New DefectRectangles
    ''' <summary>
    ''' Shows the current plate, defaulting to row 1, plate 1, and draws it at the zoom held by
    ''' TrackBar12; any exception is swallowed and the view stays as it was.
    ''' </summary>
    Public Sub LoadPlate()
        Try
            Dim Draw As New DrawPlate
            ' Row and plate are 1-based everywhere else (they are reduced by 1 before indexing),
            ' so a 0 in either one means nothing is selected yet and both are reset together.
            If CommonAtt.CurrPlate = 0 Or CommonAtt.CurrRow = 0 Then
                CommonAtt.CurrPlate = 1
                CommonAtt.CurrRow = 1
            End If

            Draw.SmallTankDrawControl(FormParent.PictureBox6)
            FormParent.Plate_View.Enabled = True

            Draw.DrawSinglePlate(CommonAtt.CurrRow, CommonAtt.CurrPlate, FormParent.PictureBox3, FormParent.TrackBar12.Value, True)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Re-ranges both plate scroll bars for the zoom now set on TrackBar12 while keeping the view
    ''' at the same relative position. On MouseUp it redraws the whole plate; while the trackbar is
    ''' still moving it draws only a red outline, which is cheaper.
    ''' </summary>
    Public Sub Zoom(ByVal MouseUp As Boolean)
        Try

            ' Annular plates are not zoomed here.
            If CommonAtt.DrawAnnularPlate = False Then
                ' Form1's row and plate are 1-based, so a value below 1 means no plate is chosen
                ' and there is nothing to zoom.
                If Form1.CurrentRow < 1 Or Form1.CurrentPlate < 1 Then Exit Sub

                Dim Draw2 As New DrawPlate
                Dim SinglePlate As New SinglePlateStruct

                CommonAtt.CurrPlate = Form1.CurrentPlate
                CommonAtt.CurrRow = Form1.CurrentRow

                ' Old positions are kept as offsets from the old Minimum so they can be mapped
                ' proportionally onto the new range.
                Dim OldH As Integer = CommonAtt.HScrollPlate.Value
                Dim OldV As Integer = CommonAtt.VScrollPlate.Value - CommonAtt.VScrollPlate.Minimum
                Dim OldHPos As Integer = OldH - CommonAtt.HScrollPlate.Minimum

                Dim OldVMax As Integer = CommonAtt.VScrollPlate.Maximum
                Dim OldVMin As Integer = CommonAtt.VScrollPlate.Minimum

                Dim OldHMax As Integer = CommonAtt.HScrollPlate.Maximum
                Dim OldHMin As Integer = CommonAtt.HScrollPlate.Minimum

                ' The trackbar holds ten times the zoom factor, e.g. 15 gives 1.5.
                Dim CurrentScaleFactor As Double = (FormParent.TrackBar12.Value / 10)
                Dim PLength As Integer = CInt(TankData.Tank.Row(CommonAtt.CurrRow - 1).Plates(CommonAtt.CurrPlate - 1).PlateLength)
                ' Pixels per unit of plate length at this zoom, e.g. a 600-pixel-wide box, a
                ' 3000-long plate and factor 1.5 give 0.2 * 1.5 = 0.3.
                Dim PScale As Double = (FormParent.PictureBox3.Width / PLength) * CurrentScaleFactor

                ' Both bars get a range symmetric about 0 that spans the drawn plate length, e.g.
                ' 3000 * 0.3 / 2 = 450 gives -450..450; the vertical bar is also sized from
                ' PlateLength.
                CommonAtt.HScrollPlate.Minimum = -(PLength * PScale / 2)
                CommonAtt.HScrollPlate.Maximum = (PLength * PScale / 2)
                CommonAtt.VScrollPlate.Minimum = -(PLength * PScale / 2)
                CommonAtt.VScrollPlate.Maximum = (PLength * PScale / 2)

                ' An old range of 0..0 would make the span ratio below divide by zero, so a span
                ' of 1 is used instead.
                If (OldVMax = 0) And (OldVMin = 0) Then
                    OldVMax = 1
                End If

                If (OldHMax = 0) And (OldHMin = 0) Then
                    OldHMax = 1
                End If

                ' Ratio of new span to old span: an old range of -300..300 (600) and a new one of
                ' -450..450 (900) give 1.5. An old value of 100 is offset 400, so NewV = 1.5 * 400
                ' - 450 = 150, the same fraction of the way along.
                Dim RVScale As Double = (CommonAtt.VScrollPlate.Maximum - CommonAtt.VScrollPlate.Minimum) / (OldVMax - OldVMin)
                Dim RHScale As Double = (CommonAtt.HScrollPlate.Maximum - CommonAtt.HScrollPlate.Minimum) / (OldHMax - OldHMin)
                ' Because the old offset lies between 0 and the old span, the scaled result lands
                ' inside the new Minimum..Maximum.
                Dim NewV As Integer = (RVScale * OldV) + CommonAtt.VScrollPlate.Minimum
                Dim NewH As Integer = (RHScale * OldHPos) + CommonAtt.HScrollPlate.Minimum

                CommonAtt.VScrollPlate.Value = NewV
                CommonAtt.HScrollPlate.Value = NewH

                ' The plate is drawn shifted by the negated scroll bar value; the vertical offset
                ' is then taken again from the value the bar actually holds.
                SinglePlateStruct.PlateCoor.HorScroll = -NewH
                SinglePlateStruct.PlateCoor.VertScroll = -NewV
                SinglePlateStruct.PlateCoor.VertScroll = -CommonAtt.VScrollPlate.Value

                ' MouseUp means the trackbar has been released, so the full plate is drawn;
                ' otherwise only the outline of the zoomed plate is shown.
                If MouseUp Then
                    Dim mv As New MovePlate

                    mv.VertPlateScroll()

                    Draw2.DrawSinglePlate(CommonAtt.CurrRow, CommonAtt.CurrPlate, FormParent.PictureBox3, FormParent.TrackBar12.Value, True)
                Else
                    ' just draw the moving rectangle
                    Draw2.ZoomOutlineSinglePlate(CommonAtt.CurrRow, CommonAtt.CurrPlate, FormParent.PictureBox3, FormParent.TrackBar12.Value)
                    Try
                        ' The picture box is reset to the cached plate bitmap and painted at once,
                        ' so the red rectangle drawn next through CreateGraphics goes onto the
                        ' screen only and vanishes at the next repaint rather than being kept in
                        ' the bitmap.
                        FormParent.PictureBox3.Image = CommonAttributes.PLATEBMP
                        FormParent.PictureBox3.Update()
                        Using blackPen As New Pen(Color.Red, 2)

                            ' Draw rectangle to screen.
                            Using g As Graphics = FormParent.PictureBox3.CreateGraphics
                                ' The rectangle is drawn from PlateCoor.PlateDimens, the plate's
                                ' on-screen bounds.
                                g.DrawRectangle(blackPen, SinglePlateStruct.PlateCoor.PlateDimens.X, SinglePlateStruct.PlateCoor.PlateDimens.Y, SinglePlateStruct.PlateCoor.PlateDimens.Width, SinglePlateStruct.PlateCoor.PlateDimens.Height)
                            End Using
                        End Using

                    Catch ex As Exception

                    End Try
                End If
            End If


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Pans the plate by the mouse movement since the previous call, e.g. a last position of (100,
    ''' 50) and a new one of (110, 45) add 10 to HorScroll and -5 to VertScroll, and the scroll bars
    ''' are set to the negated offsets.
    ''' </summary>
    Public Sub MovePlate(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim SinglePlate As New SinglePlateStruct

        SinglePlateStruct.PlateCoor.VertScroll = SinglePlateStruct.PlateCoor.VertScroll + (e.Y - Form1.plateMouseY)
        SinglePlateStruct.PlateCoor.HorScroll = SinglePlateStruct.PlateCoor.HorScroll + (e.X - Form1.plateMouseX)

        Try
            ' A value outside the bar's range makes the setter throw; the Catch then clamps the
            ' offset instead of letting the drag carry the plate past its limits.
            CommonAtt.VScrollPlate.Value = -SinglePlateStruct.PlateCoor.VertScroll
        Catch ex As Exception
            ' With the symmetric range Zoom sets, -Maximum equals Minimum, so an offset past
            ' Maximum pins the bar at one end and the offset at Maximum (and likewise for
            ' Minimum).
            If SinglePlateStruct.PlateCoor.VertScroll > CommonAtt.VScrollPlate.Maximum Then
                CommonAtt.VScrollPlate.Value = -(CommonAtt.VScrollPlate.Maximum)
                SinglePlateStruct.PlateCoor.VertScroll = CommonAtt.VScrollPlate.Maximum
            End If
            If SinglePlateStruct.PlateCoor.VertScroll < CommonAtt.VScrollPlate.Minimum Then
                CommonAtt.VScrollPlate.Value = -CommonAtt.VScrollPlate.Minimum
                SinglePlateStruct.PlateCoor.VertScroll = CommonAtt.VScrollPlate.Minimum
            End If
        End Try

        Try
            CommonAtt.HScrollPlate.Value = -SinglePlateStruct.PlateCoor.HorScroll
        Catch ex As Exception
            If SinglePlateStruct.PlateCoor.HorScroll > CommonAtt.HScrollPlate.Maximum Then
                CommonAtt.HScrollPlate.Value = -(CommonAtt.HScrollPlate.Maximum)
                SinglePlateStruct.PlateCoor.HorScroll = CommonAtt.HScrollPlate.Maximum
            End If
            If SinglePlateStruct.PlateCoor.HorScroll < CommonAtt.HScrollPlate.Minimum Then
                CommonAtt.HScrollPlate.Value = -CommonAtt.HScrollPlate.Minimum
                SinglePlateStruct.PlateCoor.HorScroll = CommonAtt.HScrollPlate.Minimum
            End If
        End Try

        ' Both bars are updated before either scroll is applied, so the plate moves on both axes
        ' in one step.
        Dim mv As New MovePlate
        mv.VertPlateScroll()
        mv.HorPlateScroll()

        ' The clamped offsets are recorded as the previous scroll values used by the scroll
        ' handling.
        SinglePlateStruct.PlateCoor.PreviousVScrollBarValue = SinglePlateStruct.PlateCoor.VertScroll
        SinglePlateStruct.PlateCoor.PreviousHScrollBarValue = SinglePlateStruct.PlateCoor.HorScroll

        ' The tank-datum display follows the state of CheckBox6 each time the plate is dragged.
        CommonAtt.ShowTankDatum = FormParent.CheckBox6.Checked

        ' The current point becomes the reference for the next delta; without this the movement
        ' since the drag started would be added again on every event.
        Form1.plateMouseX = e.X
        Form1.plateMouseY = e.Y
    End Sub

    ''' <summary>
    ''' Hover lookup for annular plates, using the event stored in CommonAtt.Pic3Mouse. It takes the
    ''' first track, in an order set by PlateToFront, whose band holds the mouse, and shows its
    ''' 1-based number in Label155, the loss of any defect under the mouse in Label157, and its
    ''' source type in Label182.
    ''' </summary>
    Public Sub TrackMouseMoveAnnular()
        Dim rect1 As Double
        Dim rect2 As Double
        Dim curMouse As Double

        If SinglePlateStruct.PlateCoor.Track IsNot Nothing Then
            Dim e As MouseEventArgs = CommonAtt.Pic3Mouse

            Dim ReverseFromI As Integer
            Dim ReverseTillI As Integer
            Dim ReverseIncr As Integer

            ' PlateToFront scans from index 0 upward, otherwise from the last index down, so this
            ' flag decides which of two overlapping tracks wins; with an empty Track array neither
            ' loop runs an iteration.
            If CommonAtt.PlateToFront = True Then
                ReverseFromI = 0
                ReverseTillI = SinglePlateStruct.PlateCoor.Track.Length - 1
                ReverseIncr = 1
            Else
                ReverseFromI = SinglePlateStruct.PlateCoor.Track.Length - 1
                ReverseTillI = 0
                ReverseIncr = -1
            End If
            Dim TrackTillI As Integer
            Dim DefTillI As Integer
            For TrackTillI = ReverseFromI To ReverseTillI Step ReverseIncr

                rect1 = SinglePlateStruct.PlateCoor.Track(TrackTillI).Rect.Top
                rect2 = SinglePlateStruct.PlateCoor.Track(TrackTillI).Rect.Bottom
                curMouse = e.Y


                ' A track is only considered when the mouse Y lies inside its top-to-bottom band.
                If ((curMouse >= rect1) And (curMouse <= rect2)) Then
                    ' Once the mouse is at or past the track's Width from its left edge, the
                    ' shared rectangle is widened by that distance plus 1, e.g. Left 100, Width
                    ' 50, e.X 160 gives Width 111 and Right 211, so the Right test below passes; a
                    ' mouse left of Left skips the track.
                    If e.X >= SinglePlateStruct.PlateCoor.Track(TrackTillI).Rect.Left Then
                        If SinglePlateStruct.PlateCoor.Track(TrackTillI).Rect.Width <= (e.X - SinglePlateStruct.PlateCoor.Track(TrackTillI).Rect.Left) Then
                            SinglePlateStruct.PlateCoor.Track(TrackTillI).Rect.Width += (e.X - SinglePlateStruct.PlateCoor.Track(TrackTillI).Rect.Left) + 1 'Get the Last of Width
                        End If
                    Else
                        Continue For
                    End If


                    ' The Y test repeats the band check above, so in effect only the Right edge
                    ' decides here.
                    If e.X <= SinglePlateStruct.PlateCoor.Track(TrackTillI).Rect.Right Then
                        If ((e.Y >= SinglePlateStruct.PlateCoor.Track(TrackTillI).Rect.Top) And (e.Y <= SinglePlateStruct.PlateCoor.Track(TrackTillI).Rect.Bottom)) = True Then
                            Dim DefAmount As Integer

                            ' If Defects is Nothing, reading Length throws and DefAmount stays 0;
                            ' indexing Defects(0) below then throws too, that is caught, and only
                            ' the track number is shown.
                            Try
                                DefAmount = SinglePlateStruct.PlateCoor.Track(TrackTillI).Defects.Length - 1
                            Catch ex As Exception

                            End Try

                            Try
                                For DefTillI = 0 To DefAmount
                                    If ((e.X >= SinglePlateStruct.PlateCoor.Track(TrackTillI).Defects(DefTillI).Rect.Left) And _
                                        (e.X <= SinglePlateStruct.PlateCoor.Track(TrackTillI).Defects(DefTillI).Rect.Right) And _
                                        (e.Y >= SinglePlateStruct.PlateCoor.Track(TrackTillI).Defects(DefTillI).Rect.Top) And _
                                        (e.Y <= SinglePlateStruct.PlateCoor.Track(TrackTillI).Defects(DefTillI).Rect.Bottom)) Then

                                        Try
                                            ' A loss above 100 shows as 100, exactly 100 shows
                                            ' "100", and a loss below 100 is shown only when it
                                            ' lies between MinLossThreshold and MaxLossThreshold,
                                            ' otherwise Label157 keeps its previous text.
                                            If SinglePlateStruct.PlateCoor.Track(TrackTillI).Defects(DefTillI).Loss > 100 Then
                                                FormParent.Label157.Text = 100
                                            ElseIf SinglePlateStruct.PlateCoor.Track(TrackTillI).Defects(DefTillI).Loss < 100 Then
                                                If SinglePlateStruct.PlateCoor.Track(TrackTillI).Defects(DefTillI).Loss >= CommonAtt.MinLossThreshold And SinglePlateStruct.PlateCoor.Track(TrackTillI).Defects(DefTillI).Loss <= CommonAtt.MaxLossThreshold Then
                                                    FormParent.Label157.Text = SinglePlateStruct.PlateCoor.Track(TrackTillI).Defects(DefTillI).Loss
                                                End If
                                            Else
                                                FormParent.Label157.Text = "100"
                                            End If


                                            ' Tracks are shown 1-based.
                                            FormParent.Label155.Text = TrackTillI + 1
                                            FormParent.Label155.Update()
                                            Try
                                                ' The type is shown only for in-threshold defects.
                                                ' In Visual Basic a string compared with Nothing is
                                                ' equal to "", so an empty type also shows "Floormap
                                                ' VS". Any failure reading TankData here, such as an
                                                ' index out of range, shows plain "Floormap".
                                                If SinglePlateStruct.PlateCoor.Track(TrackTillI).Defects(DefTillI).Loss >= CommonAtt.MinLossThreshold And SinglePlateStruct.PlateCoor.Track(TrackTillI).Defects(DefTillI).Loss <= CommonAtt.MaxLossThreshold Then
                                                    If TankData.Annular_tracks.Annular(CommonAtt.CurrentAnnular - 1).Annular_track(TrackTillI).DefectArr(DefTillI).Type = Nothing Then
                                                        FormParent.Label182.Text = "Floormap VS"
                                                    ElseIf TankData.Annular_tracks.Annular(CommonAtt.CurrentAnnular - 1).Annular_track(TrackTillI).DefectArr(DefTillI).Type = "VS" Then
                                                        FormParent.Label182.Text = "Floormap VS"
                                                    ElseIf TankData.Annular_tracks.Annular(CommonAtt.CurrentAnnular - 1).Annular_track(TrackTillI).DefectArr(DefTillI).Type = "3D" Then
                                                        FormParent.Label182.Text = "Floormap 3D"
                                                    Else
                                                        FormParent.Label182.Text = TankData.Annular_tracks.Annular(CommonAtt.CurrentAnnular - 1).Annular_track(TrackTillI).DefectArr(DefTillI).Type
                                                    End If
                                                End If
                                            Catch ex As Exception
                                                FormParent.Label182.Text = "Floormap"
                                            End Try


                                            ' The first defect under the mouse ends the lookup.
                                            Exit Sub

                                        Catch ex As Exception

                                        End Try
                                    End If
                                Next

                            Catch ex As Exception

                            End Try


                            ' The mouse is on the track but on none of its defects, so only the
                            ' track number is kept.
                            FormParent.Label157.Text = ""
                            FormParent.Label155.Text = TrackTillI + 1
                            FormParent.Label155.Update()
                            Exit Sub
                        End If
                    End If

                End If

            Next

            ' No track holds the mouse, so all three result labels are cleared.
            FormParent.Label155.Text = ""
            FormParent.Label157.Text = ""
            FormParent.Label182.Text = ""
            FormParent.Label155.Update()
        End If
    End Sub

    ''' <summary>
    ''' Hover lookup for normal plates, using the event stored in CommonAtt.Pic3Mouse. Transverse
    ''' tracks are searched first unless HideTransverse is set, then longitudinal tracks, and within
    ''' each kind note rectangles with a comment win over defects. Results go to Label39 (track),
    ''' Label41 (loss), Label42 (type), Label149 (thickness) and CommonAtt.NotCommentMessage, and
    ''' the plate-level comment is used when the mouse is only inside the plate.
    ''' </summary>
    Public Sub TrackMouseMove()
        ' These fields outlive the call, so a result from the previous mouse position must not
        ' leak into this one.
        TrackLeft = 0 ' reset variables
        TrackRight = 0
        TrackTop = 0
        TrackBottom = 0
        MousePos = 0
        MousePos2 = 0
        FoundTrans = False
        FoundLossTrack = False
        FoundLoss = 0

        TrackMouseMoveComplete = False

        ' Without loaded data no search runs; the method only marks itself complete and clears the
        ' message.
        If CommonAtt.LoadFlag = True Then
            Dim e As System.Windows.Forms.MouseEventArgs = CommonAtt.Pic3Mouse

            Dim SinglePlate As New SinglePlateStruct
            Dim ReverseFromI As Integer
            Dim ReverseTillI As Integer
            Dim ReverseIncr As Integer

            Try
                If CommonAtt.HideTransverse = False Then

                    Dim TransAmnt As Integer
                    Dim DefTillI As Integer

                    ' When there are no transverse tracks, reading Length throws and the search
                    ' jumps straight to the longitudinal tracks.
                    Try
                        TransAmnt = SinglePlateStruct.PlateCoor.Trans.Length - 1
                    Catch ex As Exception
                        GoTo ContinueNextTrack
                    End Try

                    messageTemp = ""

                    Dim NotI As Integer
                    For TrackTill_I = 0 To TransAmnt
                        ' Notes on every transverse track are checked before any transverse
                        ' defect, so a commented note under the mouse always takes priority.
                        For NotI = 0 To SinglePlateStruct.PlateCoor.Trans(TrackTill_I).Nots.Length - 1
                            If ((e.X >= SinglePlateStruct.PlateCoor.Trans(TrackTill_I).Nots(NotI).Rect.Left) And (e.X <= SinglePlateStruct.PlateCoor.Trans(TrackTill_I).Nots(NotI).Rect.Right) And _
                                (e.Y >= SinglePlateStruct.PlateCoor.Trans(TrackTill_I).Nots(NotI).Rect.Top) And (e.Y <= SinglePlateStruct.PlateCoor.Trans(TrackTill_I).Nots(NotI).Rect.Bottom)) Then

                                Try
                                    ' A space is put in front of the comment, so " " means the
                                    ' comment was empty or Nothing; that case is treated as no hit
                                    ' and the search goes on.
                                    CommonAtt.NotCommentMessage.Message = " " & TankData.NotComments.Row(CommonAtt.CurrRow - 1).Plates(CommonAtt.CurrPlate - 1).Transverse(TrackTill_I).NotsArr(NotI).Comment
                                    CommonAtt.NotCommentMessage.Position.X = e.X
                                    CommonAtt.NotCommentMessage.Position.Y = e.Y
                                    If CommonAtt.NotCommentMessage.Message = " " Then
                                    Else
                                        CommonAtt.LabelText_PlateView_NotMessage = CommonAtt.NotCommentMessage.Message
                                        TrackMouseMoveComplete = True
                                        Exit Sub
                                    End If

                                Catch ex2 As Exception

                                End Try

                            End If
                        Next

                    Next


                    ' Second pass over the transverse tracks: the first track whose rectangle
                    ' holds the mouse is named "Transverse n" (1-based) in Label39.
                    For TrackTill_I = 0 To TransAmnt

                        If ((e.X >= SinglePlateStruct.PlateCoor.Trans(TrackTill_I).Rect.Left) And (e.X <= SinglePlateStruct.PlateCoor.Trans(TrackTill_I).Rect.Right) And _
                            (e.Y >= SinglePlateStruct.PlateCoor.Trans(TrackTill_I).Rect.Top) And (e.Y <= SinglePlateStruct.PlateCoor.Trans(TrackTill_I).Rect.Bottom)) Then

                            FormParent.Label39.Text = "Transverse " & TrackTill_I + 1
                            FormParent.Label39.Update()

                            Dim DefAmount As Integer
                            ' When Defects is Nothing the labels are cleared here; if DefAmount is
                            ' then at least 0, the defect loop throws on the Nothing array and the
                            ' outer Catch carries on with the longitudinal tracks.
                            Try
                                DefAmount = SinglePlateStruct.PlateCoor.Trans(TrackTill_I).Defects.Length - 1
                            Catch ex As Exception
                                FormParent.Label39.Text = ""
                                FormParent.Label42.Text = ""
                                FormParent.Label41.Text = ""

                            End Try




                            FormParent.Label113.Visible = False

                            For DefTillI = 0 To DefAmount
                                If ((e.X >= SinglePlateStruct.PlateCoor.Trans(TrackTill_I).Defects(DefTillI).Rect.Left) And _
                                    (e.X <= SinglePlateStruct.PlateCoor.Trans(TrackTill_I).Defects(DefTillI).Rect.Right) And _
                                    (e.Y >= SinglePlateStruct.PlateCoor.Trans(TrackTill_I).Defects(DefTillI).Rect.Top) And _
                                    (e.Y <= SinglePlateStruct.PlateCoor.Trans(TrackTill_I).Defects(DefTillI).Rect.Bottom)) Then

                                    ' Get type and remark of defect
                                    If (SinglePlateStruct.PlateCoor.Trans(TrackTill_I).Defects(DefTillI).Loss >= CommonAtt.MinLossThreshold) And (SinglePlateStruct.PlateCoor.Trans(TrackTill_I).Defects(DefTillI).Loss <= CommonAtt.MaxLossThreshold) Then


                                        ' A loss above 100 is shown as 100 but does not set
                                        ' FoundTrans, so the longitudinal pass can still clear or
                                        ' replace it; only a loss of 100 or less is recorded in
                                        ' FoundTrans and FoundLoss.
                                        If SinglePlateStruct.PlateCoor.Trans(TrackTill_I).Defects(DefTillI).Loss > 100 Then

                                            FormParent.Label41.Text = 100
                                        Else
                                            FormParent.Label41.Text = SinglePlateStruct.PlateCoor.Trans(TrackTill_I).Defects(DefTillI).Loss


                                            FoundTrans = True
                                            FoundLoss = SinglePlateStruct.PlateCoor.Trans(TrackTill_I).Defects(DefTillI).Loss
                                        End If

                                        ' The thickness text is built only when a nominal
                                        ' thickness is set, with the loss capped at 100 and the
                                        ' nominal value rounded to 2 decimals.
                                        If TankData.Thick.Thickness <> 0 Then

                                            If SinglePlateStruct.PlateCoor.Trans(TrackTill_I).Defects(DefTillI).Loss > 100 Then
                                                FormParent.Label149.Text = thick.thickness(Math.Round(TankData.Thick.Thickness, 2), 100).ToString & " mm of " & Math.Round(TankData.Thick.Thickness, 2).ToString & " " & CommonAtt.UnitTxt
                                            Else
                                                FormParent.Label149.Text = thick.thickness(Math.Round(TankData.Thick.Thickness, 2), SinglePlateStruct.PlateCoor.Trans(TrackTill_I).Defects(DefTillI).Loss).ToString & " mm of " & Math.Round(TankData.Thick.Thickness, 2).ToString & " " & CommonAtt.UnitTxt
                                            End If
                                        End If
                                        ' The type is read from TankData at the plate's own row
                                        ' and plate, at the same track and defect indices as the
                                        ' drawn rectangles: "" or "VS" show "Floormap VS", "3D"
                                        ' shows "Floormap 3D", and any other value is shown as it
                                        ' is.
                                        If TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).Transverse(TrackTill_I).DefectArr(DefTillI).Type = "" Then
                                            FormParent.Label42.Text = "Floormap VS"
                                        ElseIf TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).Transverse(TrackTill_I).DefectArr(DefTillI).Type = "VS" Then
                                            FormParent.Label42.Text = "Floormap VS"
                                        ElseIf TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).Transverse(TrackTill_I).DefectArr(DefTillI).Type = "3D" Then
                                            FormParent.Label42.Text = "Floormap 3D"
                                        Else
                                            FormParent.Label42.Text = TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).Transverse(TrackTill_I).DefectArr(DefTillI).Type
                                        End If
                                        FormParent.Label39.Update()
                                        FormParent.Label42.Update()
                                        FormParent.Label41.Update()

                                        ' Without overlay the first accepted transverse defect
                                        ' ends the search; with overlay the longitudinal tracks
                                        ' are still searched and may show a larger loss.
                                        If CommonAtt.OverlayAllDefectsOnTracksPlateView = False Then
                                            TrackMouseMoveComplete = True
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            Next

                            ' The mouse is on a transverse track but on none of its qualifying
                            ' defects.
                            If FoundTrans = False Then
                                FormParent.Label149.Text = ""
                                FormParent.Label42.Text = ""
                                FormParent.Label41.Text = ""
                            End If

                            ' With Trackfill and no overlay, a transverse track under the mouse
                            ' stops the search even without a defect, so longitudinal tracks
                            ' beneath it are not examined.
                            If CommonAtt.Trackfill = True Then
                                If CommonAtt.OverlayAllDefectsOnTracksPlateView = False Then
                                    TrackMouseMoveComplete = True
                                    Exit Sub
                                End If
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try

' Reached after the transverse pass, through the GoTo when there are no transverse tracks, or
' after an exception in that pass.
ContinueNextTrack:
            Try
                Dim TrackTillJ As Integer
                Dim DefTillI As Integer

                ' Same scan-order rule as the annular lookup; if Track is Nothing, reading Length
                ' throws and the outer Catch ends the search.
                If CommonAtt.PlateToFront = True Then
                    ReverseFromI = 0
                    ReverseTillI = SinglePlateStruct.PlateCoor.Track.Length - 1
                    ReverseIncr = 1
                Else
                    ReverseFromI = SinglePlateStruct.PlateCoor.Track.Length - 1
                    ReverseTillI = 0
                    ReverseIncr = -1
                End If
                Dim NotI As Integer
                Dim TrackStartI As Integer = 0
                ' Notes on longitudinal tracks come first; a track whose Nots array is missing
                ' throws inside the Try and is just skipped.
                For TrackStartI = ReverseFromI To ReverseTillI Step ReverseIncr
                    Try
                        For NotI = 0 To SinglePlateStruct.PlateCoor.Track(TrackStartI).Nots.Length - 1
                            If ((e.X >= SinglePlateStruct.PlateCoor.Track(TrackStartI).Nots(NotI).Rect.Left) And (e.X <= SinglePlateStruct.PlateCoor.Track(TrackStartI).Nots(NotI).Rect.Right) And _
                                (e.Y >= SinglePlateStruct.PlateCoor.Track(TrackStartI).Nots(NotI).Rect.Top) And (e.Y <= SinglePlateStruct.PlateCoor.Track(TrackStartI).Nots(NotI).Rect.Bottom)) Then

                                CommonAtt.NotCommentMessage.Message = " " & TankData.NotComments.Row(CommonAtt.CurrRow - 1).Plates(CommonAtt.CurrPlate - 1).Track(TrackStartI).NotsArr(NotI).Comment
                                CommonAtt.NotCommentMessage.Position.X = e.X
                                CommonAtt.NotCommentMessage.Position.Y = e.Y

                                Dim NotPos As New Point(e.X, e.Y)
                                If CommonAtt.NotCommentMessage.Message = " " Then
                                Else
                                    CommonAtt.LabelText_PlateView_NotMessage = CommonAtt.NotCommentMessage.Message
                                    TrackMouseMoveComplete = True
                                    Exit Sub
                                End If
                            End If

                        Next
                    Catch ex As Exception

                    End Try

                Next

                ' No longitudinal note matched, so any note message left from earlier is removed.
                CommonAtt.NotCommentMessage.Message = ""
                CommonAtt.LabelText_PlateView_NotMessage = ""

                For TrackTillJ = ReverseFromI To ReverseTillI Step ReverseIncr

                    ' On "H" plates the track's vertical extent is stored as its left/right and
                    ' the mouse Y as the primary position, so both orientations are held in the
                    ' same along/across terms.
                    If SinglePlateStruct.PlateCoor.PlateOrient = "H" Then
                        TrackLeft = SinglePlateStruct.PlateCoor.Track(TrackTillJ).Rect.Top
                        TrackRight = SinglePlateStruct.PlateCoor.Track(TrackTillJ).Rect.Bottom
                        TrackTop = SinglePlateStruct.PlateCoor.Track(TrackTillJ).Rect.Left
                        TrackBottom = SinglePlateStruct.PlateCoor.Track(TrackTillJ).Rect.Right
                        MousePos = e.Y
                        MousePos2 = e.X
                    Else
                        TrackLeft = SinglePlateStruct.PlateCoor.Track(TrackTillJ).Rect.Left
                        TrackRight = SinglePlateStruct.PlateCoor.Track(TrackTillJ).Rect.Right
                        TrackTop = SinglePlateStruct.PlateCoor.Track(TrackTillJ).Rect.Top
                        TrackBottom = SinglePlateStruct.PlateCoor.Track(TrackTillJ).Rect.Bottom
                        MousePos = e.X
                        MousePos2 = e.Y

                    End If


                    Dim DefAmt As Integer
                    ' A track without defects is skipped; its labels are cleared only when no
                    ' transverse result is being shown, and otherwise Label39 takes the 1-based
                    ' track number.
                    Try
                        DefAmt = SinglePlateStruct.PlateCoor.Track(TrackTillJ).Defects.Length - 1
                        If FoundTrans = False Then
                            FormParent.Label39.Text = TrackTillJ + 1
                        End If
                    Catch ex As Exception
                        If FoundTrans = False Then
                            FormParent.Label39.Text = ""
                            FormParent.Label41.Text = ""
                            FormParent.Label149.Text = ""
                        End If
                        Continue For
                    End Try

                    For DefTillI = 0 To DefAmt
                        If ((e.X >= SinglePlateStruct.PlateCoor.Track(TrackTillJ).Defects(DefTillI).Rect.Left) And _
                            (e.X <= SinglePlateStruct.PlateCoor.Track(TrackTillJ).Defects(DefTillI).Rect.Right) And _
                            (e.Y >= SinglePlateStruct.PlateCoor.Track(TrackTillJ).Defects(DefTillI).Rect.Top) And _
                            (e.Y <= SinglePlateStruct.PlateCoor.Track(TrackTillJ).Defects(DefTillI).Rect.Bottom)) Then
                            Try

                                ' With a transverse result showing, a longitudinal defect counts
                                ' only when its loss is greater, e.g. transverse 30 against track
                                ' 45 shows 45, while track 20 leaves FoundLossTrack False and the
                                ' search goes on.
                                If FoundTrans = True Then
                                    If SinglePlateStruct.PlateCoor.Track(TrackTillJ).Defects(DefTillI).Loss > FoundLoss Then
                                        If (SinglePlateStruct.PlateCoor.Track(TrackTillJ).Defects(DefTillI).Loss >= CommonAtt.MinLossThreshold) And (SinglePlateStruct.PlateCoor.Track(TrackTillJ).Defects(DefTillI).Loss <= CommonAtt.MaxLossThreshold) Then
                                            FormParent.Label41.Text = SinglePlateStruct.PlateCoor.Track(TrackTillJ).Defects(DefTillI).Loss
                                        End If

                                        FoundLossTrack = True
                                    End If
                                Else
                                    ' Without a transverse result, a loss above 100 shows 100 and
                                    ' ends the search at once, without type or thickness.
                                    If SinglePlateStruct.PlateCoor.Track(TrackTillJ).Defects(DefTillI).Loss > 100 Then
                                        FormParent.Label41.Text = 100
                                        TrackMouseMoveComplete = True
                                        Exit Sub
                                    Else
                                        ' FoundLossTrack is set even when the loss is outside the
                                        ' thresholds, so the search still ends below but the type
                                        ' and thickness labels are not updated.
                                        If (SinglePlateStruct.PlateCoor.Track(TrackTillJ).Defects(DefTillI).Loss >= CommonAtt.MinLossThreshold) And (SinglePlateStruct.PlateCoor.Track(TrackTillJ).Defects(DefTillI).Loss <= CommonAtt.MaxLossThreshold) Then
                                            FormParent.Label41.Text = SinglePlateStruct.PlateCoor.Track(TrackTillJ).Defects(DefTillI).Loss
                                        End If
                                        FoundLossTrack = True
                                    End If
                                End If

                                FormParent.Label39.Text = TrackTillJ + 1

                                ' Thickness and type are filled in only for in-threshold losses,
                                ' by the same rules as in the transverse pass.
                                If FoundLossTrack = True Then
                                    If (SinglePlateStruct.PlateCoor.Track(TrackTillJ).Defects(DefTillI).Loss >= CommonAtt.MinLossThreshold) And (SinglePlateStruct.PlateCoor.Track(TrackTillJ).Defects(DefTillI).Loss <= CommonAtt.MaxLossThreshold) Then


                                        If TankData.Thick.Thickness <> 0 Then

                                            If SinglePlateStruct.PlateCoor.Track(TrackTillJ).Defects(DefTillI).Loss > 100 Then
                                                FormParent.Label149.Text = thick.thickness(Math.Round(TankData.Thick.Thickness, 2), 100).ToString & " mm of " & Math.Round(TankData.Thick.Thickness, 2).ToString & " " & CommonAtt.UnitTxt
                                            Else
                                                FormParent.Label149.Text = thick.thickness(Math.Round(TankData.Thick.Thickness, 2), SinglePlateStruct.PlateCoor.Track(TrackTillJ).Defects(DefTillI).Loss).ToString & " mm of " & Math.Round(TankData.Thick.Thickness, 2).ToString & " " & CommonAtt.UnitTxt
                                            End If
                                        End If
                                        If TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).Track(TrackTillJ).DefectArr(DefTillI).Type = "" Then
                                            FormParent.Label42.Text = "Floormap VS"
                                        ElseIf TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).Track(TrackTillJ).DefectArr(DefTillI).Type = "VS" Then
                                            FormParent.Label42.Text = "Floormap VS"
                                        ElseIf TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).Track(TrackTillJ).DefectArr(DefTillI).Type = "3D" Then
                                            FormParent.Label42.Text = "Floormap 3D"
                                        Else
                                            FormParent.Label42.Text = TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).Track(TrackTillJ).DefectArr(DefTillI).Type
                                        End If
                                        FormParent.Label39.Update()
                                        FormParent.Label42.Update()
                                        FormParent.Label41.Update()
                                        FormParent.Label149.Update()

                                    End If
                                    TrackMouseMoveComplete = True
                                    Exit Sub

                                End If
                            Catch ex As Exception
                                ' A failure while reading this defect, such as a TankData index
                                ' out of range, clears the loss and type and ends the search,
                                ' unless a transverse result is being shown.
                                If FoundTrans = False Then
                                    FormParent.Label41.Text = ""
                                    FormParent.Label42.Text = ""
                                    FormParent.Label39.Update()
                                    FormParent.Label42.Update()
                                    FormParent.Label41.Update()
                                    FormParent.Label149.Update()
                                    TrackMouseMoveComplete = True
                                    Exit Sub
                                End If
                            End Try

                        End If

                    Next
                    ' When a track yields no accepted defect and no transverse result is showing,
                    ' its labels are cleared before the next track is tried.
                    If FoundTrans = False Then
                        FormParent.Label41.Text = ""
                        FormParent.Label42.Text = ""
                        FormParent.Label149.Text = ""
                        FormParent.Label39.Update()
                        FormParent.Label42.Update()
                        FormParent.Label41.Update()
                        FormParent.Label149.Update()
                    End If
                Next
                ' Nothing was accepted on any longitudinal track, so the labels are cleared unless
                ' a transverse result holds them.
                If FoundTrans = False Then
                    FormParent.Label41.Text = ""
                    FormParent.Label39.Text = ""
                    FormParent.Label42.Text = ""
                    FormParent.Label149.Update()
                    FormParent.Label39.Update()
                    FormParent.Label42.Update()
                    FormParent.Label41.Update()
                    FormParent.Label149.Update()
                End If

                ' A mouse inside the plate bounds but on no accepted item gets the plate-level
                ' comment, stored without the leading space used for note comments.
                If e.X >= SinglePlateStruct.PlateCoor.PlateDimens.Left Then
                    If e.X <= SinglePlateStruct.PlateCoor.PlateDimens.Right Then
                        If e.Y >= SinglePlateStruct.PlateCoor.PlateDimens.Top Then
                            If e.Y <= SinglePlateStruct.PlateCoor.PlateDimens.Bottom Then

                                CommonAtt.NotCommentMessage.Message = TankData.NotComments.Row(CommonAtt.CurrRow - 1).Plates(CommonAtt.CurrPlate - 1).Comment
                                CommonAtt.NotCommentMessage.Position.X = e.X
                                CommonAtt.NotCommentMessage.Position.Y = e.Y

                                TrackMouseMoveComplete = True
                                Exit Sub
                            End If
                        End If
                    End If
                End If
                FormParent.Label113.Visible = False


            Catch ex As Exception

            End Try
        End If
        ' Reached when LoadFlag is False, when the search ends with nothing found outside the
        ' plate, or after a swallowed exception.
        TrackMouseMoveComplete = True

        ' No hit means no message, so the message label is hidden and the message text cleared.
        FormParent.Label66.Visible = False
        CommonAtt.NotCommentMessage.Message = ""

    End Sub

    ''' <summary>
    ''' Runs the hover search, then updates the coordinate labels and the
    ''' vertical scale itself.
    ''' </summary>
    Public Sub GetMousePosition(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim p As New Point
        p.X = e.X
        p.Y = e.Y
        CommonAtt.Pic3Mouse = e


        ' TrackMouseMove reads CommonAtt.Pic3Mouse rather than taking a parameter, so the event
        ' must be stored there before it runs.
        TrackMouseMove()

        Dim Draw As New DrawPlate

        ' Mouse Position / Tooltip Handlers
        Dim SinglePlate As New SinglePlateStruct
        ' The reference corner decides the origin of the readout: "BR" and "TR" measure X back
        ' from the right edge, "BL" and "TL" from the left; "BR" and "BL" measure Y up from the
        ' bottom, "TR" and "TL" down from the top. Any other code leaves the labels unchanged.
        Dim PR As String = SinglePlateStruct.PlateCoor.PlateRef
        Dim Scale As Double = SinglePlateStruct.PlateCoor.Scale
        If e.X >= SinglePlateStruct.PlateCoor.PlateDimens.Left Then
            If e.X <= SinglePlateStruct.PlateCoor.PlateDimens.Right Then
                Select Case PR
                    Case "BR"
                        ' Example: Left 50, Width 400, Scale 0.5 and e.X 150 give 300 - 100 - 800
                        ' = -600, negated to 600 units from the right edge, whereas "TL" gives 300
                        ' - 100 = 200 from the left edge.
                        FormParent.Label34.Text = -Math.Round((e.X / Scale) - (SinglePlateStruct.PlateCoor.PlateDimens.Left / Scale) - (SinglePlateStruct.PlateCoor.PlateDimens.Width / Scale), 2)
                    Case "TR"
                        FormParent.Label34.Text = -Math.Round((e.X / Scale) - (SinglePlateStruct.PlateCoor.PlateDimens.Left / Scale) - (SinglePlateStruct.PlateCoor.PlateDimens.Width / Scale), 2)
                    Case "BL"
                        FormParent.Label34.Text = Math.Round((e.X / Scale) - (SinglePlateStruct.PlateCoor.PlateDimens.Left / Scale), 2)
                    Case "TL"
                        FormParent.Label34.Text = Math.Round((e.X / Scale) - (SinglePlateStruct.PlateCoor.PlateDimens.Left / Scale), 2)
                End Select
            Else
                ' Positions outside the plate read as "0" rather than a negative or oversized
                ' distance.
                FormParent.Label34.Text = "0"
            End If
        Else
            FormParent.Label34.Text = "0"
        End If

        If e.Y >= SinglePlateStruct.PlateCoor.PlateDimens.Top Then
            If e.Y <= SinglePlateStruct.PlateCoor.PlateDimens.Bottom Then
                Select Case PR
                    Case "BR"
                        FormParent.Label35.Text = -Math.Round((e.Y / Scale) - (SinglePlateStruct.PlateCoor.PlateDimens.Top / Scale) - (SinglePlateStruct.PlateCoor.PlateDimens.Height / Scale), 2)
                    Case "BL"
                        FormParent.Label35.Text = -Math.Round((e.Y / Scale) - (SinglePlateStruct.PlateCoor.PlateDimens.Top / Scale) - (SinglePlateStruct.PlateCoor.PlateDimens.Height / Scale), 2)
                    Case "TR"
                        FormParent.Label35.Text = Math.Round((e.Y / Scale) - (SinglePlateStruct.PlateCoor.PlateDimens.Top / Scale), 2)
                    Case "TL"
                        FormParent.Label35.Text = Math.Round((e.Y / Scale) - (SinglePlateStruct.PlateCoor.PlateDimens.Top / Scale), 2)
                End Select

                ' The vertical scale is drawn with a marker at the mouse Y while the mouse is
                ' within the plate's height, and without one when it is below the plate; above the
                ' plate the scale is not redrawn.
                Draw.DrawVScale(FormParent.VerScaleBox, e.Y)
            Else
                FormParent.Label35.Text = "0"
                Draw.DrawVScale(FormParent.VerScaleBox)
            End If
        Else
            FormParent.Label35.Text = "0"
        End If
    End Sub
End Class
