' Handles mouse input on PictureBox11 in two modes chosen by CommonAtt.ShowVacPlate: a
' single-plate view, where dragging along a plate side records a new vacuum entry on the current
' plate, and a tank view, where dragging around the annular ring in the full version opens
' MPIForm. MouseDown stores the starting pixel, distance or angle in the shared fields. MouseMove
' draws live feedback and hover labels from the stored data. MouseUp reads the start values back
' to fill and show a dialog, so one gesture relies on the three handlers running in that order.
' IsOverWeld, set during MouseMove, decides in MouseDown whether a press measures a side or drags
' the plate.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pixel positions of the press and release of a side measurement in the plate view; the start
    ''' pair is written by MouseDown, the end pair by MouseUp.
    ''' </summary>
    Public Shared VacMouseXStart As Integer
    Public Shared VacMouseYStart As Integer
    Public Shared VacMouseXEnd As Integer
    Public Shared VacMouseYEnd As Integer
    ''' <summary>
    ''' The same points converted into plate distances by Vacuum.VacMouseMoveX and VacMouseMoveY;
    ''' MouseUp orders each start and end pair so the smaller value fills the dialog's first box.
    ''' </summary>
    Public Shared VacDistanceXStart As Integer
    Public Shared VacDistanceYStart As Integer
    Public Shared VacDistanceXEnd As Integer
    Public Shared VacDistanceYEnd As Integer
    ''' <summary>
    ''' Read by MouseUp to decide whether a release ends a side measurement; this file never assigns
    ''' it.
    ''' </summary>
    Public Shared HoveringOverSide As Boolean

    ''' <summary>
    ''' Index of the vacuum rectangle under the cursor when VacMenu was opened; it is set only when
    ''' such a rectangle exists, which is also the only case that enables MenuItem3.
    ''' </summary>
    Private DeleteLoop As Integer
    ''' <summary>
    ''' True from the moment VacMenu is shown until the next MouseUp, which only clears it and
    ''' returns; in the full version MouseMove also returns early while it is set.
    ''' </summary>
    Private ContextActive As Boolean

    ''' <summary>
    ''' True between a MouseDown inside the tank ring and the following MouseUp; MouseMove draws the
    ''' drag arc only while it is set.
    ''' </summary>
    Private MPIMouseDown As Boolean
    ''' <summary>
    ''' Ring-drag angles in degrees: StartAng and EndAng are raw CalcAngle values shown in MPIForm,
    ''' TempStart is StartAng shifted by -90 for DrawArc, PrevAngle is the last shifted mouse angle
    ''' used to erase, and SweepAngle runs from TempStart to the mouse.
    ''' </summary>
    Private SweepAngle As Double
    Private StartAng As Double
    Private TempStart As Double
    Private PrevAngle As Double
    Private EndAng As Double

    ''' <summary>
    ''' Set by MouseMove when LocateRectSide finds the cursor on a plate side; MouseDown then
    ''' records a measurement start instead of starting a plate drag.
    ''' </summary>
    Private IsOverWeld As Boolean
    ''' <summary>
    ''' MouseDown does nothing unless this is True, and the tank-view MouseUp path and the drag-arc
    ''' drawing also require it; the hover labels do not.
    ''' </summary>
    Public Shared FULL_VERSION As Boolean

    Friend WithEvents Label3 As System.Windows.Forms.Label

    ''' <summary>
    ''' Ends a gesture begun in MouseDown: in the plate view it opens the context menu or turns a
    ''' side drag into a new vacuum entry through VacCaption, and in the tank view it finishes a
    ''' ring drag through MPIForm and redraws the ring.
    ''' </summary>
    Private Sub PictureBox11_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox11.MouseUp
        ' A new Vacuum helper is built from the form's controls for each event; its Prevside and
        ' distance methods supply the side and measurements used below.
        Dim VacRect As New Vacuum(Me, PictureBox11, StatusBar1, VacInfoLabel, VacMenu)
        ' Setting Cursor.Clip to Nothing lifts any confinement of the cursor to a rectangle.
        Cursor.Clip = Nothing
        If ContextActive = True Then ContextActive = False : Exit Sub
        If CommonAtt.ShowVacPlate = True Then
            ' Ends any plate drag begun in MouseDown and puts CommonAtt.BarePlate back as the
            ' shown image.
            CommonAtt.VacMouseDown = False
            PictureBox11.Image = CommonAtt.BarePlate

            If e.Button = Windows.Forms.MouseButtons.Right Then
                MenuItem3.Enabled = False
                ' Hit-tests each vacuum rectangle in order; the first one that contains the cursor
                ' enables MenuItem3 and stores its index in DeleteLoop. If none matches, MenuItem3
                ' stays disabled and DeleteLoop keeps its old value.
                For i = 0 To SinglePlateStruct.PlateCoor.Vacs.Length - 1 Step 1
                    Dim Path As New System.Drawing.Drawing2D.GraphicsPath
                    Path.AddRectangle(SinglePlateStruct.PlateCoor.Vacs(i).Rect)
                    If Path.IsVisible(e.X, e.Y) Then
                        MenuItem3.Enabled = True
                        DeleteLoop = i
                        Exit For
                    End If
                Next
                ' Collapsing the label to zero size hides it while the menu is open.
                VacInfoLabel.Width = 0
                VacInfoLabel.Height = 0
                Dim V_Location As New Point
                V_Location.X = e.X
                V_Location.Y = e.Y
                ContextActive = True
                VacMenu.Show(PictureBox11, V_Location)
                Exit Sub
            End If

            If HoveringOverSide = True Then

                ' Only a left release completes a measurement; other buttons leave the start
                ' values unused.
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    VacMouseXEnd = e.X
                    VacMouseYEnd = e.Y
                    VacDistanceXEnd = VacRect.VacMouseMoveX(e.X)
                    VacDistanceYEnd = VacRect.VacMouseMoveY(e.Y)
                    ' Current entry count of the plate's Vacuum array, which is also the index the
                    ' new entry receives. Row and plate numbers are 1-based, hence the -1.
                    Dim VacLen As Integer = TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum.Length
                    Dim ShowCap As New VacCaption
                    ShowCap.Owner = Me
                    ShowCap.StartPosition = FormStartPosition.CenterParent

                    ' Records the side of the drag; sides 1 and 3 are measured along X, sides 2
                    ' and 4 along Y.
                    CommonAtt.CurrentSide = VacRect.Prevside


                    ' Orders start and end so TextBox1 always holds the smaller distance,
                    ' whichever way the user dragged; a start of 500 and an end of 200 on side 1
                    ' give 200 and then 500, both formatted by Measure_Display. A side outside 1
                    ' to 4 leaves both boxes untouched.
                    Select Case VacRect.Prevside
                        Case 1
                            If VacDistanceXStart < VacDistanceXEnd Then
                                ShowCap.TextBox1.Text = Measure_Display(VacDistanceXStart)
                                ShowCap.TextBox2.Text = Measure_Display(VacDistanceXEnd)
                            Else
                                ShowCap.TextBox1.Text = Measure_Display(VacDistanceXEnd)
                                ShowCap.TextBox2.Text = Measure_Display(VacDistanceXStart)
                            End If
                        Case 2
                            If VacDistanceYStart < VacDistanceYEnd Then
                                ShowCap.TextBox1.Text = Measure_Display(VacDistanceYStart)
                                ShowCap.TextBox2.Text = Measure_Display(VacDistanceYEnd)
                            Else
                                ShowCap.TextBox1.Text = Measure_Display(VacDistanceYEnd)
                                ShowCap.TextBox2.Text = Measure_Display(VacDistanceYStart)
                            End If
                        Case 3
                            If VacDistanceXStart < VacDistanceXEnd Then
                                ShowCap.TextBox1.Text = Measure_Display(VacDistanceXStart)
                                ShowCap.TextBox2.Text = Measure_Display(VacDistanceXEnd)
                            Else
                                ShowCap.TextBox1.Text = Measure_Display(VacDistanceXEnd)
                                ShowCap.TextBox2.Text = Measure_Display(VacDistanceXStart)
                            End If
                        Case 4
                            If VacDistanceYStart < VacDistanceYEnd Then
                                ShowCap.TextBox1.Text = Measure_Display(VacDistanceYStart)
                                ShowCap.TextBox2.Text = Measure_Display(VacDistanceYEnd)
                            Else
                                ShowCap.TextBox1.Text = Measure_Display(VacDistanceYEnd)
                                ShowCap.TextBox2.Text = Measure_Display(VacDistanceYStart)
                            End If
                    End Select

                    Dim FomReturn As Integer
                    ' The new entry is added before the dialog, which writes its start, end and
                    ' caption into the last entry. Any result other than DialogResult.OK (1) drops
                    ' it again, leaving the plate data unchanged.
                    ReDim Preserve TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum(VacLen)
                    FomReturn = ShowCap.ShowDialog(FormParent)

                    If FomReturn <> 1 Then
                        ReDim Preserve TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum(VacLen - 1)
                    Else
                        ' Only the side is written here; SetCoorVac is then called, and the
                        ' rectangles drawn next are read from SinglePlateStruct.PlateCoor.Vacs.
                        TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum(VacLen).Side = VacRect.Prevside
                        VacRect.SetCoorVac()
                        ' Draws into BarePlate itself, so the red rectangles remain part of the
                        ' bitmap that is later set as the background image.
                        Dim G As Graphics = Graphics.FromImage(CommonAtt.BarePlate)

                        Try
                            ' Index VacLen is the new entry, so the loop covers every stored
                            ' entry; each rectangle is painted, SetCoorVac runs again and the
                            ' rectangle is painted a second time. Any exception ends the drawing
                            ' silently and keeps whatever was already painted.
                            For i = 0 To VacLen
                                G.FillRectangle(Brushes.Red, SinglePlateStruct.PlateCoor.Vacs(i).Rect)
                                G.DrawRectangle(Pens.Black, SinglePlateStruct.PlateCoor.Vacs(i).Rect)
                                VacRect.SetCoorVac()
                                G.FillRectangle(Brushes.Red, SinglePlateStruct.PlateCoor.Vacs(i).Rect)
                                G.DrawRectangle(Pens.Black, SinglePlateStruct.PlateCoor.Vacs(i).Rect)
                            Next

                        Catch ex As Exception
                        End Try
                        G.Dispose()

                    End If

                    ' Set as the background whether the dialog was confirmed or cancelled.
                    PictureBox11.BackgroundImage = CommonAtt.BarePlate
                End If

            Else
                ' A release that is not on a plate side clears PlateDoubleClicked.
                PlateDoubleClicked = False
            End If

        ElseIf FULL_VERSION = True Then
            ' A right-click in the tank view opens MPIMenu offset 10 pixels right of and below the
            ' cursor.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Dim V_Location As New Point
                V_Location.X = e.X + 10
                V_Location.Y = e.Y + 10
                MPIMenu.Show(PictureBox11, V_Location)
                Exit Sub
            End If

            ' A ring drag finishes only if MouseDown started it inside the ring; the flag is
            ' cleared first, so a later release does nothing.
            If MPIMouseDown = True Then
                MPIMouseDown = False

                Dim VacDrawData As New GraphicsData
                Dim VacRectCoor As New RegionCoordinates
                ' Ring geometry is built only with at least three annular plates; with fewer, the
                ' drag ends without a dialog.
                If TankData.Tank.Annular.NoOfPlates >= 3 Then

                    AnnularNumber = 0
                    ' Ring centre in PictureBox11 client pixels: the annular offset scaled by
                    ' CommonAtt.Scale, plus Vacuum's centre, minus the picture box position.
                    ' MouseDown and MouseMove use the same calculation, so the angles from all
                    ' three handlers agree.
                    Dim CentreX = (CommonAtt.XAnnularOffset * CommonAtt.Scale) + Vacuum.CentreX - PictureBox11.Left
                    Dim CentreY = (CommonAtt.YAnnularOffset * CommonAtt.Scale) + Vacuum.CentreY - PictureBox11.Top

                    CommonAtt.InnerDiameter = TankData.Tank.Annular.InnerDiameter
                    Dim InnerDiameter As Double
                    Dim Radius As Double
                    ' With no stored inner diameter, the tank diameter is used directly as the
                    ' drawn diameter and is written back to InnerDTextBox divided by Vacuum.Scale;
                    ' otherwise the stored diameter is multiplied by Vacuum.Scale. A stored 30000
                    ' at a scale of 0.01 gives a drawn diameter of 300.
                    If CommonAtt.InnerDiameter = 0 Or CommonAtt.InnerDiameter = Nothing Then
                        Dim idiameter As Integer = GraphicsData.VacTank.TankDiameter
                        CommonAtt.InnerDiameter = idiameter
                        InnerDiameter = idiameter
                        CommonAtt.InnerDTextBox.Text = Math.Round((idiameter / Vacuum.Scale), 0)
                    Else
                        InnerDiameter = (TankData.Tank.Annular.InnerDiameter) * Vacuum.Scale
                    End If

                    Radius = InnerDiameter / 2

                    ' Bounding square of the ring, centred on CentreX and CentreY with side
                    ' InnerDiameter; it is used both for drawing and for CalcAngle.
                    Dim InnerRect As New System.Drawing.RectangleF
                    InnerRect.X = -Radius + CentreX
                    InnerRect.Y = -Radius + CentreY
                    InnerRect.Width = InnerDiameter
                    InnerRect.Height = InnerDiameter

                    Dim G As Graphics = Graphics.FromImage(CommonAtt.VACBMP)
                    ' Draws a blue 20-pixel tick upward from the top of the ring into VACBMP.
                    G.DrawLine(Pens.Blue, InnerRect.X + (InnerRect.Width / 2), InnerRect.Y, InnerRect.X + (InnerRect.Width / 2), InnerRect.Y - 20)
                    ' EndAng stays in the raw CalcAngle frame like StartAng, so the distance
                    ' passed to MPIForm is their absolute difference; StartAng 10 and an end of 40
                    ' give 30.
                    Dim m As Double = VacRect.CalcAngle(e.X, e.Y, CentreX, CentreY, InnerRect)
                    EndAng = m



                    Dim NewMPI As MPIForm = New MPIForm()
                    NewMPI.Owner = Me
                    NewMPI.StartPosition = FormStartPosition.CenterParent
                    NewMPI.TextBox1.Text = StartAng
                    NewMPI.TextBox2.Text = EndAng
                    NewMPI.Label3.Text = NewMPI.CalculateDistance_String(Math.Abs(m - StartAng))
                    ' The dialog is modal; its result is not read here, and the ring is redrawn
                    ' either way.
                    NewMPI.ShowDialog(FormParent)
                    NewMPI.Dispose()

                    ' Paints a 12-pixel white band centred 4 pixels outside the inner circle over
                    ' the band where the drag arc was shown, redraws the stored arcs with
                    ' DrawMPIs, and then restores the 1-pixel black outline at the original size.
                    Dim mPen As New Pen(Color.White, 12)
                    Dim mPen2 As New Pen(Color.Black, 1)
                    Dim OutRect As RectangleF = InnerRect
                    OutRect.X = OutRect.X - 4
                    OutRect.Y = OutRect.Y - 4
                    OutRect.Width = OutRect.Width + 8
                    OutRect.Height = OutRect.Height + 8

                    PictureBox11.Image = CommonAtt.VACBMP
                    G.DrawArc(mPen, OutRect, 0, 360)
                    VacRect.DrawMPIs(G)


                    ' Shrinks the rectangle back to InnerRect before the outline is drawn.
                    OutRect.X = OutRect.X + 4
                    OutRect.Y = OutRect.Y + 4
                    OutRect.Width = OutRect.Width - 8
                    OutRect.Height = OutRect.Height - 8

                    G.DrawArc(mPen2, OutRect, 0, 360)
                    G.Dispose()

                End If
            End If
        End If
    End Sub

    Private Sub DrawMPI()

    End Sub

    ''' <summary>
    ''' Runs on every mouse move. In the tank view it draws the ring-drag arc and shows the MPI
    ''' comment found by angle. In the plate view it drags the plate, tracks sides and shows details
    ''' of the vacuum entry under the cursor.
    ''' </summary>
    Private Sub PictureBox11_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox11.MouseMove
        Dim MouseAngle As Double
        Dim VacRect As New Vacuum(Me, PictureBox11, StatusBar1, VacInfoLabel, VacMenu)
        Vacuum.VacMouse = e
        Dim MouseLoc As New Point
        ' Declared Static, so the font is created on the first move and reused by every later
        ' call.
        Static MyFont As New Font("Arial", 10, FontStyle.Bold)

        If CommonAtt.ShowVacPlate = False Then
            ' The event is stored in CommonAtt.VacMouse before a new thread runs
            ' VacMouseMoveThread; one thread is started for each move event.
            CommonAtt.VacMouse = e
            Dim VacMouseThd As New System.Threading.Thread(AddressOf VacRect.VacMouseMoveThread)
            VacMouseThd.Start()

            ' OutSideTankRing decides whether the MPI hover label is considered at all.
            Dim OutsideTank As Boolean = VacRect.OutSideTankRing(CommonAtt.VacMouse, PictureBox11)
            Dim OverMPI As Boolean = VacRect.MPIsegment(e, PictureBox11)

            Dim VacDrawData As New GraphicsData
            Dim VacRectCoor As New RegionCoordinates
            Dim mt As Double
            If TankData.Tank.Annular.NoOfPlates >= 3 Then

                AnnularNumber = 0
                Dim CentreX = (CommonAtt.XAnnularOffset * CommonAtt.Scale) + Vacuum.CentreX - PictureBox11.Left
                Dim CentreY = (CommonAtt.YAnnularOffset * CommonAtt.Scale) + Vacuum.CentreY - PictureBox11.Top

                CommonAtt.InnerDiameter = TankData.Tank.Annular.InnerDiameter
                Dim InnerDiameter As Double
                Dim Radius As Double
                If CommonAtt.InnerDiameter = 0 Or CommonAtt.InnerDiameter = Nothing Then
                    Dim idiameter As Integer = GraphicsData.VacTank.TankDiameter
                    CommonAtt.InnerDiameter = idiameter
                    InnerDiameter = idiameter
                    CommonAtt.InnerDTextBox.Text = Math.Round((idiameter / Vacuum.Scale), 0)
                Else
                    InnerDiameter = (TankData.Tank.Annular.InnerDiameter) * Vacuum.Scale
                End If

                Radius = InnerDiameter / 2

                Dim InnerRect As New System.Drawing.RectangleF
                ' Ring bounds padded by 4 pixels on each side are passed to CalcAngle; the drag
                ' drawing below pads them again.
                InnerRect.X = -Radius + CentreX - 4
                InnerRect.Y = -Radius + CentreY - 4
                InnerRect.Width = InnerDiameter + 8
                InnerRect.Height = InnerDiameter + 8
                ' Draws straight onto the control's screen surface, so the arc is not kept in
                ' VACBMP and disappears when the control repaints.
                Dim g As Graphics = PictureBox11.CreateGraphics()
                g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None
                mt = VacRect.CalcAngle(e.X, e.Y, CentreX, CentreY, InnerRect)
                ' The raw angle is kept for the MPI hover test, which compares it with stored
                ' start and end angles.
                MouseAngle = mt

                ' Shifts mt by -90 degrees into the frame given to DrawArc, wrapping values up to
                ' 90 into the 270 to 360 range; 30 becomes 300 and 120 becomes 30.
                Select Case mt
                    Case Is <= 90
                        mt = 270 + mt
                    Case Is <= 180
                        mt -= 90
                    Case Is <= 270
                        mt -= 90
                    Case Is <= 360
                        mt -= 90
                End Select

                If FULL_VERSION = True Then

                    If MPIMouseDown = True Then
                        ' The blue arc is drawn on a square padded by 6 pixels and the white
                        ' eraser on one padded by 8; with pens 10 and 16 wide, the white stroke
                        ' fully covers the blue one.
                        InnerRect.X = (-Radius + CentreX) - 6
                        InnerRect.Y = (-Radius + CentreY) - 6
                        InnerRect.Width = InnerDiameter + 12
                        InnerRect.Height = InnerDiameter + 12

                        Dim InnerRect2 As RectangleF = InnerRect

                        InnerRect2.X = InnerRect2.X - 2
                        InnerRect2.Y = InnerRect2.Y - 2
                        InnerRect2.Width = InnerRect2.Width + 4
                        InnerRect2.Height = InnerRect2.Height + 4

                        Dim myPen3 As New Pen(Color.Blue, 10)
                        Dim myPen4 As New Pen(Color.White, 16)

                        ' Sweep from the press to the mouse, both shifted. A zero result, from a
                        ' zero sweep or a zero radius, becomes a full 360 circle, and a negative
                        ' one wraps: TempStart 350 and mt 20 give -330 and then 30.
                        SweepAngle = mt - TempStart

                        If (2 * Math.PI * Radius / 360 * SweepAngle) = 0 Then
                            SweepAngle = 360
                        End If

                        Dim v As Double = 2 * Math.PI * Radius / 360
                        Dim vt As Double = TempStart
                        If SweepAngle < 0 Then
                            SweepAngle = 360 + SweepAngle

                        End If

                        ' Below 10 degrees the whole white circle is repainted; otherwise only the
                        ' span between the current angle and PrevAngle is painted white, which
                        ' clears any part of the last blue arc outside the new one before the blue
                        ' arc is drawn again.
                        If SweepAngle < 10 Then
                            g.DrawEllipse(myPen4, InnerRect2)
                        Else
                            g.DrawArc(myPen4, InnerRect2, mt, PrevAngle - mt)

                        End If


                        g.DrawArc(myPen3, InnerRect, TempStart, SweepAngle)
                        ' Remembered for the next move's erase.
                        PrevAngle = mt
                        myPen3.Dispose()
                        myPen4.Dispose()
                    End If

                End If
                g.Dispose()
            End If

            If OutsideTank = False Then
                Try
                    ' MPI entries are matched by the raw mouse angle, inclusive at both ends; the
                    ' first match shows its comment and stops, and each earlier non-match hides
                    ' the label again. With no MPI array the exception is swallowed and the label
                    ' keeps its previous state.
                    Dim MPICnt As Integer = TankData.Tank.Annular.MPI.Length - 1
                    VacInfoLabel.Font = MyFont
                    VacInfoLabel.Width = 0
                    VacInfoLabel.Height = 0

                    For i = 0 To MPICnt
                        If MouseAngle >= TankData.Tank.Annular.MPI(i).StartAngle And MouseAngle <= TankData.Tank.Annular.MPI(i).EndAngle Then
                            Dim MessageStr As String = "Floor to Shell Weld Comment: "
                            VacInfoLabel.Text = MessageStr & Chr(13) & Chr(10) & TankData.Tank.Annular.MPI(i).Comment

                            MouseLoc.X = e.X + 10
                            MouseLoc.Y = e.Y + 10
                            Dim LineCnt As Integer = 0
                            Dim LineLen As Integer
                            ' The label is sized from its text: the width is half the font height
                            ' per character of the longest line, and the height is one font height
                            ' per line. With a font height of 16, the 29-character header line and
                            ' a shorter comment give 232 by 32.
                            Dim MyLines As String() = VacInfoLabel.Text.Split(Chr(13))
                            Dim CntLines As Integer = MyLines.Length
                            For j = 0 To CntLines - 1
                                LineLen = MyLines(j).Length
                                If LineCnt < LineLen Then
                                    LineCnt = LineLen
                                End If
                            Next
                            Dim MyWidth As Integer = (MyFont.Height / 2) * LineCnt
                            VacInfoLabel.Width = MyWidth
                            VacInfoLabel.Height = MyFont.Height * CntLines
                            VacInfoLabel.Location = MouseLoc
                            VacInfoLabel.Update()

                            Exit For
                        Else
                            VacInfoLabel.Width = 0
                            VacInfoLabel.Height = 0
                        End If
                    Next

                    PictureBox11.Update()
                Catch ex As Exception

                End Try
            End If

            ' Outside the ring the label is hidden and nothing else is done for this move.
            If OutsideTank = True Then
                VacInfoLabel.Width = 0
                VacInfoLabel.Height = 0
                Exit Sub
            End If

        Else

            ' In the plate view of the full version, a drag begun inside the plate moves it;
            ' otherwise TrackVacPlateMouse runs on a new thread.
            If FULL_VERSION = True Then

                If CommonAtt.VacMouseDown = True Then
                    ' Moves the plate with the mouse, copies VacRow and VacPlate into the current
                    ' row and plate used for vacuum data, redraws the plate with DrawVACPlate and
                    ' returns, which skips the hover label.
                    Dim VacPlate As New a2DPlate
                    VacPlate.MovePlate(e)
                    Dim Draw As New DrawPlate

                    CommonAtt.CurrentVacRow = CommonAtt.VacRow
                    CommonAtt.CurrectVacPlate = CommonAtt.VacPlate
                    Draw.DrawVACPlate(CommonAtt.VacRow, CommonAtt.VacPlate, PictureBox11, 7)
                    PictureBox11.Image = CommonAtt.BarePlate
                    PictureBox11.Update()
                    Exit Sub
                Else
                    Dim VacThd As New System.Threading.Thread(AddressOf VacRect.TrackVacPlateMouse)
                    VacThd.Start()
                End If

                ' A left-button drag calls DrawVacCrack when the previous move found a side.
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    If IsOverWeld = True Then
                        VacRect.DrawVacCrack()
                    End If
                End If

                If ContextActive = True Then Exit Sub
            End If

            Try
                ' Over a side, the label is hidden and IsOverWeld is set so the next MouseDown
                ' starts a measurement; the vacuum hit test is skipped.
                If VacRect.LocateRectSide(e) = True Then
                    VacInfoLabel.Width = 0
                    VacInfoLabel.Height = 0
                    PictureBox11.Update()
                    IsOverWeld = True
                    Exit Sub
                End If

                IsOverWeld = False

                ' Hit-tests each rectangle; the first one under the cursor fills the label from
                ' the Vacuum entry with the same index, so PlateCoor.Vacs and the plate's Vacuum
                ' array must share indexes. A miss on every rectangle leaves the label hidden.
                Dim Cnt As Integer = SinglePlateStruct.PlateCoor.Vacs.Length - 1

                VacInfoLabel.Font = MyFont

                Dim Start As Integer
                Dim Stop_Num As Integer

                For i = 0 To Cnt
                    Using Path As New System.Drawing.Drawing2D.GraphicsPath
                    Path.AddRectangle(SinglePlateStruct.PlateCoor.Vacs(i).Rect)
                    If Path.IsVisible(e.X, e.Y) Then
                        ' Sides 1 and 3 report X1 to X2, sides 2 and 4 report Y1 to Y2; the length
                        ' is end minus start, and each value is formatted by Measure_Display and
                        ' followed by CommonAtt.UnitTxt. Any other side value leaves the previous
                        ' text.
                        Select Case TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum(i).Side
                            Case 1
                                Start = TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum(i).X1
                                Stop_Num = TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum(i).X2
                                VacInfoLabel.Text = "Length: " & Measure_Display(TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum(i).X2 - TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum(i).X1) & " " & CommonAtt.UnitTxt & Chr(13) & Chr(10) & "Start: " & Measure_Display(Start) & " " & CommonAtt.UnitTxt & Chr(13) & Chr(10) & "End: " & Measure_Display(Stop_Num) & " " & CommonAtt.UnitTxt & Chr(13) & Chr(10) & "Comment: " & TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum(i).Caption

                            Case 2
                                Start = TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y1
                                Stop_Num = TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y2
                                VacInfoLabel.Text = "Length: " & Measure_Display(TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y2 - TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y1) & " " & CommonAtt.UnitTxt & Chr(13) & Chr(10) & "Start: " & Measure_Display(Start) & " " & CommonAtt.UnitTxt & Chr(13) & Chr(10) & "End: " & Measure_Display(Stop_Num) & " " & CommonAtt.UnitTxt & Chr(13) & Chr(10) & "Comment: " & TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum(i).Caption


                            Case 3
                                Start = TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum(i).X1
                                Stop_Num = TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum(i).X2
                                VacInfoLabel.Text = "Length: " & Measure_Display(TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum(i).X2 - TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum(i).X1) & " " & CommonAtt.UnitTxt & Chr(13) & Chr(10) & "Start: " & Measure_Display(Start) & " " & CommonAtt.UnitTxt & Chr(13) & Chr(10) & "End: " & Measure_Display(Stop_Num) & " " & CommonAtt.UnitTxt & Chr(13) & Chr(10) & "Comment: " & TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum(i).Caption


                            Case 4
                                Start = TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y1
                                Stop_Num = TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y2
                                VacInfoLabel.Text = "Length: " & Measure_Display(TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y2 - TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y1) & " " & CommonAtt.UnitTxt & Chr(13) & Chr(10) & "Start: " & Measure_Display(Start) & " " & CommonAtt.UnitTxt & Chr(13) & Chr(10) & "End: " & Measure_Display(Stop_Num) & " " & CommonAtt.UnitTxt & Chr(13) & Chr(10) & "Comment: " & TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum(i).Caption
                        End Select


                        MouseLoc.X = e.X + 10
                        MouseLoc.Y = e.Y + 10
                        Dim MyMessage = "Comment: " & TankData.Tank.Row(CommonAtt.CurrentVacRow - 1).Plates(CommonAtt.CurrectVacPlate - 1).Vacuum(i).Caption
                        ' The width is fixed at ten font heights; the height is four lines plus
                        ' one per 12 characters of the comment line. A 24-character caption gives
                        ' 33 characters, and 33/12 + 4 = 6.75, times 16, gives 108 pixels.
                        Dim MyWidth As Integer = MyFont.Height * 10
                        VacInfoLabel.Width = MyWidth
                        VacInfoLabel.Height = MyFont.Height * ((MyMessage.Length / 12) + 4)
                        VacInfoLabel.Location = MouseLoc
                        VacInfoLabel.Update()
                        Exit For
                    Else
                        VacInfoLabel.Width = 0
                        VacInfoLabel.Height = 0
                    End If
                    End Using
                Next
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Starts a gesture for MouseUp, but only for the left button in the full version. In the plate
    ''' view it begins a plate drag or records the measurement start; in the tank view it records
    ''' the start angle of a ring drag.
    ''' </summary>
    Private Sub PictureBox11_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox11.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim VacRect As New Vacuum(Me, PictureBox11, StatusBar1, VacInfoLabel, VacMenu)
            Cursor.Clip = Nothing
            ' Stored for the OutSideTankRing test below.
            CommonAtt.VacMouse = e

            If FULL_VERSION = True Then

                If CommonAtt.ShowVacPlate Then
                    If e.Button = Windows.Forms.MouseButtons.Left Then
                        ' If the previous move did not find a side, a press inside the plate
                        ' rectangle, edges included, begins a plate drag and returns. A press
                        ' anywhere else falls through and is recorded as a measurement start.
                        If IsOverWeld = False Then
                            Dim VacData As New GraphicsData
                            If e.X >= GraphicsData.DrawData.Row(CommonAtt.VacRow - 1).PlateArr(CommonAtt.VacPlate - 1).PlateRect.Left Then
                                If e.X <= GraphicsData.DrawData.Row(CommonAtt.VacRow - 1).PlateArr(CommonAtt.VacPlate - 1).PlateRect.Right Then
                                    If e.Y >= GraphicsData.DrawData.Row(CommonAtt.VacRow - 1).PlateArr(CommonAtt.VacPlate - 1).PlateRect.Top Then
                                        If e.Y <= GraphicsData.DrawData.Row(CommonAtt.VacRow - 1).PlateArr(CommonAtt.VacPlate - 1).PlateRect.Bottom Then
                                            CommonAtt.VacMouseDown = True
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            End If

                        End If
                        ' Pixel position and distance of the press; MouseUp pairs them with the
                        ' release values.
                        VacMouseXStart = e.X
                        VacMouseYStart = e.Y

                        VacDistanceXStart = VacRect.VacMouseMoveX(e.X)
                        VacDistanceYStart = VacRect.VacMouseMoveY(e.Y)
                    End If
                Else

                    ' Presses outside the ring are ignored, so MPIMouseDown stays False and the
                    ' release does nothing.
                    Dim outsideTank As Boolean = VacRect.OutSideTankRing(CommonAtt.VacMouse, PictureBox11)

                    If outsideTank = False Then
                        Dim VacDrawData As New GraphicsData
                        Dim VacRectCoor As New RegionCoordinates
                        If TankData.Tank.Annular.NoOfPlates >= 3 Then

                            AnnularNumber = 0
                            Dim CentreX = (CommonAtt.XAnnularOffset * CommonAtt.Scale) + Vacuum.CentreX - PictureBox11.Left
                            Dim CentreY = (CommonAtt.YAnnularOffset * CommonAtt.Scale) + Vacuum.CentreY - PictureBox11.Top

                            CommonAtt.InnerDiameter = TankData.Tank.Annular.InnerDiameter
                            Dim InnerDiameter As Double
                            Dim Radius As Double
                            If CommonAtt.InnerDiameter = 0 Or CommonAtt.InnerDiameter = Nothing Then
                                Dim idiameter As Integer = GraphicsData.VacTank.TankDiameter
                                CommonAtt.InnerDiameter = idiameter
                                InnerDiameter = idiameter
                                CommonAtt.InnerDTextBox.Text = Math.Round((idiameter / Vacuum.Scale), 0)
                            Else
                                InnerDiameter = (TankData.Tank.Annular.InnerDiameter) * Vacuum.Scale
                            End If

                            Radius = InnerDiameter / 2

                            Dim InnerRect As New System.Drawing.RectangleF
                            InnerRect.X = -Radius + CentreX
                            InnerRect.Y = -Radius + CentreY
                            InnerRect.Width = InnerDiameter
                            InnerRect.Height = InnerDiameter
                            ' Draws a blue tick at the top of the ring and a red line from there
                            ' to the centre straight onto the screen.
                            Dim g As Graphics = PictureBox11.CreateGraphics()
                            g.DrawLine(Pens.Blue, InnerRect.X + (InnerRect.Width / 2), InnerRect.Y, InnerRect.X + (InnerRect.Width / 2), InnerRect.Y - 20)

                            Dim InnerRect2 As New System.Drawing.RectangleF
                            InnerRect2.X = e.X
                            InnerRect2.Y = e.Y
                            InnerRect2.Width = CentreX - e.X
                            InnerRect2.Height = CentreY - e.Y

                            g.DrawLine(Pens.Red, InnerRect.X + (InnerRect.Width / 2), InnerRect.Y, InnerRect.X + (InnerRect.Width / 2), InnerRect.Y + (InnerRect.Height / 2))
                            g.Dispose()

                            ' StartAng keeps the raw angle for MPIForm, while TempStart gets the
                            ' same -90 shift that MouseMove applies, so DrawArc's start and sweep
                            ' share one frame; an m of 60 gives a TempStart of 330.
                            Dim m As Double = VacRect.CalcAngle(e.X, e.Y, CentreX, CentreY, InnerRect)

                            StartAng = m

                            Select Case m
                                Case Is <= 90
                                    TempStart = 270 + m
                                Case Is <= 180
                                    TempStart = m - 90
                                Case Is <= 270
                                    TempStart = m - 90
                                Case Is <= 360
                                    TempStart = m - 90
                            End Select

                            ' PrevAngle starts at the press, so the first erase covers only the
                            ' span moved since the press.
                            PrevAngle = TempStart

                            ' Enables the arc drawing in MouseMove and the dialog in MouseUp.
                            MPIMouseDown = True

                        End If
                    End If
                End If

            End If
        End If

    End Sub


End Class
