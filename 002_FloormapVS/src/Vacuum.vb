' Draws and hit-tests a vacuum view of the tank floor. DrawVac renders the whole layout into
' Common.CommonAtt.VACBMP at a fixed 0.9 scale, with red arcs for the annular MPI entries.
' SetCoorVac, DrawCrackString, LocateRectSide and DrawVacCrack handle the strips, labels and a
' dragged bar on one plate. State is shared through TankData.Tank, GraphicsData.VacTank,
' SinglePlateStruct.PlateCoor, Common.CommonAtt and this class's shared fields, which DrawVac
' fills for the annular hit tests. SetCoorVac must run before DrawCrackString, and LocateRectSide
' sets Prevrect and Prevside before DrawVacCrack reads them. Pointer readouts go to the status bar
' passed to the constructor.
Imports System.Drawing.Drawing2D
Imports VB = Microsoft.VisualBasic

Public Class Vacuum


#Region "Declarations"


    ''' <summary>
    ''' Result of SearchVacRowPlate. Row and Plate are 1-based indexes, and both are 0 when nothing
    ''' was hit. Track is the 1-based index of the hit transverse or track rectangle, held as text.
    ''' MaxLoss is the largest defect Loss found there and is never below 0.
    ''' </summary>
    Public Structure Cell
        Public Row As Integer
        Public Plate As Integer
        Public Track As String
        Public MaxLoss As Integer
    End Structure

    'Digital Scrolling with the region coordinates on form1
    Public Shared CanvasWidth As Double
    Public Shared CanvasHeight As Double
    Public Shared CanvasLeft As Double
    Public Shared CanvasRight As Double
    Public Shared CanvasTop As Double
    Public Shared CanvasBottom As Double
    Public Shared CanvasXCentre As Double
    Public Shared CanvasYCentre As Double
    ''' <summary>
    ''' CentreX and CentreY are copied from RegionCoordinates.Coor by DrawVac. DrawMPIs and the
    ''' three annular hit tests add the annular offsets to them to find the ring centre.
    ''' </summary>
    Public Shared CentreX As Double
    Public Shared CentreY As Double
    ''' <summary>
    ''' DrawVac sets this to 0.9 and does not restore it, unlike Common.CommonAtt.Scale. Diameters
    ''' and thicknesses in the annular methods are multiplied by it, and VacMouseMoveThread divides
    ''' pointer pixels by it.
    ''' </summary>
    Public Shared Scale As Double
    Private PrevCommentRect As RectangleF

    Private MouseScroll As Boolean

    ''' <summary>
    ''' Latest Cell found under the pointer. VacMouseMoveThread writes it on every call, including
    ''' the empty Cell when no plate was hit.
    ''' </summary>
    Private MaxInfo As Cell = Nothing
    Private RefImage As Bitmap
    Private PrevRefRect As RectangleF
    ''' <summary>
    ''' Origin for the layout-position readout in VacMouseMoveThread; distances are taken from this
    ''' point in pixels and then divided by Scale.
    ''' </summary>
    Private RefPosition As Point
    ''' <summary>
    ''' Pointer position read by TrackVacPlateMouse and DrawVacCrack, which both expect it to be set
    ''' before they run. In TrackVacPlateMouse a Nothing value is caught and no panel changes.
    ''' </summary>
    Public Shared VacMouse As System.Windows.Forms.MouseEventArgs
    ''' <summary>
    ''' Last bar rectangle filled by DrawVacCrack, in picture-box pixels, kept after the call
    ''' returns.
    ''' </summary>
    Public Shared PrevScrollVacRect As Rectangle
    ''' <summary>
    ''' Blue brush and 10 pt Arial used for every label DrawCrackString writes; CrackStringSize
    ''' measures with the same font, so the layout box matches the text.
    ''' </summary>
    Private CrackBrush As New SolidBrush(Color.Blue)
    Private CrackFont As New Font("Arial", 10, FontStyle.Regular)
    ''' <summary>
    ''' 1-based segment found by SearchVACAnnulars, 0 after a miss. MPIsegment and OutSideTankRing
    ''' also reset it to 0 whenever the annular has at least 3 plates.
    ''' </summary>
    Private AnnularNumber As Integer
    Private PrevARCSweep As Integer
    Private PrevARCAngle As Integer

    ''' <summary>
    ''' Prevrect and Prevside hold the edge band and side chosen by LocateRectSide (1 top, 2 right,
    ''' 3 bottom, 4 left, 0 none). DrawVacCrack clips the cursor to Prevrect and draws its bar
    ''' inside it.
    ''' </summary>
    Public Shared Prevrect As Rectangle
    Public Shared Prevside As Integer
    ''' <summary>
    ''' Pointer position at the end of the previous DrawVacCrack call, used to size the strip erased
    ''' on the next call.
    ''' </summary>
    Public Shared PrevMouse As System.Windows.Forms.MouseEventArgs

    ''' <summary>
    ''' The constructor replaces these default instances, so status text and drawing go to the
    ''' controls the caller passes in.
    ''' </summary>
    Private PB As New PictureBox
    Private SB As New StatusBar
    Private Cm As New ContextMenu
    Private TI As New Label
    Private IL As New Label
    Private FormOwner As Form

    Private DeleteLoop As Integer

#End Region
    ''' <summary>
    ''' Only stores the caller's controls; nothing is drawn or read until the other methods are
    ''' called.
    ''' </summary>
    Public Sub New(ByVal Forms As Form, ByVal PicBox As PictureBox, ByVal StatBar As StatusBar, ByVal InfoLabel As Label, ByVal ContextMenu As ContextMenu)
        SB = StatBar
        PB = PicBox
        IL = InfoLabel
        FormOwner = Forms
        Cm = ContextMenu
    End Sub

#Region "Draw Vac Plates"


    ''' <summary>
    ''' Copies VACBMP onto g, then strokes one red 9 px arc per entry in TankData.Tank.Annular.MPI
    ''' around the annular circle. The arc rectangle is the circle grown by 10 px on every side, so
    ''' the arcs sit just outside the ring edge; MPIsegment builds the same rectangle for its hit
    ''' test. Any exception ends the drawing silently and keeps the arcs already drawn.
    ''' </summary>
    Public Sub DrawMPIs(ByVal g As Graphics)
        Try
            Dim GraphicData As New GraphicsData
            Dim TankD As New TankData
            ' The ring centre is the annular offset at Common.CommonAtt.Scale, added to
            ' CentreX/CentreY and shifted by PictureBox11's position. MPIsegment and
            ' OutSideTankRing instead use the class Scale and the control passed to them. The two
            ' scales are equal only while DrawVac runs.
            Dim translateX As Double = Common.CommonAtt.XAnnularOffset * Common.CommonAtt.Scale + CentreX - Forms.FormParent.PictureBox11.Left
            Dim translateY As Double = Common.CommonAtt.YAnnularOffset * Common.CommonAtt.Scale + CentreY - Forms.FormParent.PictureBox11.Top
            Dim diameter As Double
            Common.CommonAtt.InnerDiameter = TankData.Tank.Annular.InnerDiameter
            ' With no inner diameter on the annular, the tank diameter from GraphicsData.VacTank
            ' is used directly as a pixel diameter, and the text box shows it divided by Scale.
            ' Otherwise the stored diameter is multiplied by Scale. Example: a VacTank diameter of
            ' 900 at Scale 0.9 shows 1000 in InnerDTextBox.
            If Common.CommonAtt.InnerDiameter = 0 Or Common.CommonAtt.InnerDiameter = 0 Then
                Dim InnerDiameterMM As Integer = CInt(GraphicsData.VacTank.TankDiameter)
                Common.CommonAtt.InnerDiameter = InnerDiameterMM
                diameter = InnerDiameterMM
                Common.CommonAtt.InnerDTextBox.Text = CStr(Math.Round(InnerDiameterMM / Scale, 0))
            Else
                diameter = TankData.Tank.Annular.InnerDiameter * Scale
            End If
            Dim radius As Double = diameter / 2
            Dim loop1 As Integer
            Dim ang As Double
            Dim SweepANgle As Double

            ' A Nothing MPI array throws here, before VACBMP or any arc is drawn, and the Catch
            ' leaves g untouched.
            Dim loopend As Integer = TankData.Tank.Annular.MPI.Length - 1

            Dim gp As New System.Drawing.Drawing2D.GraphicsPath

            Dim RectF As New RectangleF
            ' Example: diameter 900 and centre (500, 400) give a 920 px square at (40, -60).
            RectF.X = -radius + translateX - 10
            RectF.Y = -radius + translateY - 10
            RectF.Width = diameter + 20
            RectF.Height = diameter + 20

            g.DrawImage(Common.CommonAtt.VACBMP, 0, 0)

            Dim Pen As New Pen(Color.Red, 9)

            ' Antialiasing is set on the caller's Graphics and stays on after the method returns.
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            ' ConvertAng turns each start angle, measured clockwise from the top as in
            ' SearchVACAnnulars, into the GDI+ angle measured clockwise from 3 o'clock; the sweep
            ' is used as stored.
            For loop1 = 0 To loopend
                gp.Reset()
                ang = ConvertAng(TankData.Tank.Annular.MPI(loop1).StartAngle)
                ConvertAng(TankData.Tank.Annular.MPI(loop1).EndAngle)
                SweepANgle = TankData.Tank.Annular.MPI(loop1).SweepAngle
                ' An arc that would run past 360 is split into two pieces in the same figure.
                ' Example: start 80 converts to 350, so a sweep of 30 draws 350 to 360 and then 0
                ' to 20.
                If ang + SweepANgle > 360 Then
                    gp.AddArc(RectF, ang, 360 - ang)
                    gp.AddArc(RectF, 0, SweepANgle - (360 - ang))
                Else
                    gp.AddArc(RectF, ang, SweepANgle)
                End If
                g.DrawPath(Pen, gp)
            Next
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Renders the whole-tank vacuum view into Common.CommonAtt.VACBMP at a fixed scale of 0.9 with
    ''' no scroll offset. It then puts back the caller's scale, scroll offsets and TankData.Tank.
    ''' There is no Try, so an exception part way through leaves Scale at 0.9, the scroll offsets at
    ''' zero and TankData.Tank as used for drawing instead of the saved TEMP_Tank.
    ''' </summary>
    Public Sub DrawVac(ByVal Ctrl As Control, ByVal Picturebox1 As PictureBox)
        Dim savedScrollOffsetX As Integer = CInt(Common.CommonAtt.ScrollOffsetX)
        Dim savedScrollOffsetY As Integer = CInt(Common.CommonAtt.ScrollOffsetY)
        Common.CommonAtt.ScrollOffsetX = 0
        Common.CommonAtt.ScrollOffsetY = 0

        Dim DrawGraphicData As New DrawGraphicData
        Dim dGr As New FillGraphicData
        Dim Tank As New TankData
        ' TEMP_Tank keeps the caller's tank so it can be put back at the end, after the drawing
        ' calls have finished with TankData.Tank.
        TankData.TEMP_Tank = TankData.Tank
        Dim currentScale As Single = CSng(Common.CommonAtt.Scale)
        ' Drawing always uses 0.9, whatever zoom the caller is at. The previous value was saved in
        ' currentScale and is restored at the end.
        Common.CommonAtt.Scale = 0.9
        dGr.FillControl(Ctrl, True, False, False)
        Dim Region As New RegionCoordinates
        ' The centre and control bounds are copied only after FillControl has run, and the class
        ' Scale is then set to 0.9. The annular hit tests read these shared fields later, so they
        ' describe this drawing and not the caller's zoom.
        CentreX = RegionCoordinates.Coor.CentreX
        CentreY = RegionCoordinates.Coor.CentreY
        CanvasBottom = RegionCoordinates.Coor.CtrlBottom
        CanvasHeight = RegionCoordinates.Coor.CtrlHeight
        CanvasLeft = RegionCoordinates.Coor.CtrlLeft
        CanvasRight = RegionCoordinates.Coor.CtrlRight
        CanvasTop = RegionCoordinates.Coor.CtrlTop
        CanvasWidth = RegionCoordinates.Coor.CtrlWidth
        Scale = Common.CommonAtt.Scale
        DrawGraphicData.DrawControlVAC(CType(Ctrl, PictureBox), True)
        Dim CommonD As New Common
        ' DrawMPIs paints over VACBMP after DrawControlVAC, so the arcs sit on top of the plate
        ' layout. The Graphics is disposed before Update repaints the control.
        Dim g As Graphics = Graphics.FromImage(Common.CommonAtt.VACBMP)
        DrawMPIs(g)
        g.Dispose()
        Ctrl.Update()

        ' TankData.VacTank keeps the tank used for this drawing, and then Tank is set back to
        ' TEMP_Tank. GraphicsData.VacTank is set from DrawData only after DrawMPIs has run, so the
        ' fallback diameter in DrawMPIs reads the VacTank left by the previous call.
        ' SearchVacRowPlate reads its plate rectangles from this VacTank.
        TankData.VacTank = TankData.Tank
        TankData.Tank = TankData.TEMP_Tank
        Dim GraphicsData As New GraphicsData
        GraphicsData.VacTank = GraphicsData.DrawData
        Common.CommonAtt.Scale = currentScale
        Common.CommonAtt.ScrollOffsetX = savedScrollOffsetX
        Common.CommonAtt.ScrollOffsetY = savedScrollOffsetY
    End Sub


    ''' <summary>
    ''' Writes the pointer's distance from the plate's reference corner to status panels 0 and 1,
    ''' and the current row and plate to panel 2. Each axis is updated only while VacMouse lies
    ''' within the plate's span on that axis; outside it the panel keeps its last text. The
    ''' arithmetic matches VacMouseMoveX and VacMouseMoveY, but the result is rounded to
    ''' Common.CommonAtt.dp places and passed through Measure_Display.
    ''' </summary>
    Public Sub TrackVacPlateMouse()
        Try
            Dim RefPoint As Point
            RefPoint.X = VacMouse.X
            RefPoint.Y = VacMouse.Y
            Dim Dp As New DrawPlate
            Dim SPlateS As New SinglePlateStruct
            Dim PlateRef As String = SinglePlateStruct.PlateCoor.PlateRef
            If VacMouse.X >= SinglePlateStruct.PlateCoor.PlateDimens.Left Then
                If VacMouse.X <= SinglePlateStruct.PlateCoor.PlateDimens.Right Then
                    ' Right-hand references measure from the right edge and left-hand ones from
                    ' the left edge, since -(X - Left - Width)/s equals (Right - X)/s. Example:
                    ' Left 100, Width 200, plate Scale 0.5 and X 250 give 100 for BR and TR, and
                    ' 300 for BL and TL.
                    Select Case PlateRef


                        Case "BR"
                            SB.Panels(0).Text = "From plate reference, X: " & CStr(Forms.FormParent.Measure_Display(-Math.Round(VacMouse.X / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Left / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Width / SinglePlateStruct.PlateCoor.Scale, Common.CommonAtt.dp)))
                        Case "TR"
                            SB.Panels(0).Text = "From plate reference, X: " & CStr(Forms.FormParent.Measure_Display(-Math.Round(VacMouse.X / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Left / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Width / SinglePlateStruct.PlateCoor.Scale, Common.CommonAtt.dp)))
                        Case "BL"
                            SB.Panels(0).Text = "From plate reference, X: " & CStr(Forms.FormParent.Measure_Display(Math.Round(VacMouse.X / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Left / SinglePlateStruct.PlateCoor.Scale, Common.CommonAtt.dp)))
                        Case "TL"
                            SB.Panels(0).Text = "From plate reference, X: " & CStr(Forms.FormParent.Measure_Display(Math.Round(VacMouse.X / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Left / SinglePlateStruct.PlateCoor.Scale, Common.CommonAtt.dp)))
                    End Select
                End If
            End If
            If VacMouse.Y >= SinglePlateStruct.PlateCoor.PlateDimens.Top Then
                If VacMouse.Y <= SinglePlateStruct.PlateCoor.PlateDimens.Bottom Then
                    ' Bottom references measure up from the bottom edge as (Bottom - Y)/s, and top
                    ' references measure down from the top edge as (Y - Top)/s. Example: Top 50,
                    ' Height 100, plate Scale 0.5 and Y 80 give 140 for BR and BL, and 60 for TR
                    ' and TL.
                    Select Case PlateRef


                        Case "BR"
                            SB.Panels(1).Text = "From plate reference, Y: " & CStr(Forms.FormParent.Measure_Display(-Math.Round(VacMouse.Y / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Top / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Height / SinglePlateStruct.PlateCoor.Scale, Common.CommonAtt.dp)))
                        Case "BL"
                            SB.Panels(1).Text = " From plate reference, Y: " & CStr(Forms.FormParent.Measure_Display(-Math.Round(VacMouse.Y / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Top / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Height / SinglePlateStruct.PlateCoor.Scale, Common.CommonAtt.dp)))
                        Case "TR"
                            SB.Panels(1).Text = "From plate reference, Y: " & CStr(Forms.FormParent.Measure_Display(Math.Round(VacMouse.Y / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Top / SinglePlateStruct.PlateCoor.Scale, Common.CommonAtt.dp)))
                        Case "TL"
                            SB.Panels(1).Text = "From plate reference, Y: " & CStr(Forms.FormParent.Measure_Display(Math.Round(VacMouse.Y / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Top / SinglePlateStruct.PlateCoor.Scale, Common.CommonAtt.dp)))
                    End Select
                End If
            End If
            ' CurrentVacRow and CurrectVacPlate are shown as stored, not found from the pointer,
            ' so this panel stays the same while the pointer moves.
            SB.Panels(2).Text = "Row: " & CStr(Common.CommonAtt.CurrentVacRow) & ",  Plate: " & CStr(Common.CommonAtt.CurrectVacPlate)
            SB.Update()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Moves an angle measured clockwise from the top to the GDI+ origin at 3 o'clock by
    ''' subtracting 90, adding 360 to values up to 90. Examples: 0 gives 270, 90 gives 360, 135
    ''' gives 45 and 360 gives 270. Inputs above 360 match no case and return 0. Negative inputs
    ''' take the first case, so -30 gives 240.
    ''' </summary>
    Public Function ConvertAng(ByVal angle As Double) As Double
        Select Case angle
            Case Is <= 90
                Return (270 + angle)
            Case Is <= 180
                Return angle - 90
            Case Is <= 270
                Return (angle - 90)
            Case Is <= 360
                Return (angle - 90)
        End Select
    End Function

    ''' <summary>
    ''' Draws the text label for entry Xloop of the current plate's Vacuum array next to its strip:
    ''' the length with UnitTxt, the smaller and larger ends as Start and End, and the Caption. It
    ''' reads the strip rectangle from SinglePlateStruct.PlateCoor.Vacs(Xloop), so SetCoorVac must
    ''' already have run for the same row and plate. CurrentVacRow and CurrectVacPlate are 1-based,
    ''' hence the - 1.
    ''' </summary>
    Public Sub DrawCrackString(ByVal g As Graphics, ByVal Xloop As Integer)
        Dim VacD As New SinglePlateStruct
        Dim TankD As New TankData
        Dim str As String = ""
        Dim sizeF As SizeF
        Dim recF As New RectangleF
        Dim side As Integer
        Dim StrFrmt As New StringFormat
        Dim StrFrmt2 As New StringFormat(StringFormatFlags.DirectionVertical)

        side = TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Side
        StrFrmt.Alignment = StringAlignment.Near

        Dim Lengt As Integer = TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X2 - TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X1
        ' An Integer compared with Nothing tests for 0, so an entry with no X extent is measured
        ' on Y.
        If Lengt = Nothing Then
            Lengt = TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y2 - TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y1
        End If
        ' Lengt > 0 holds only when X2 > X1, or when X1 = X2 and Y2 > Y1. An entry whose
        ' coordinates run backwards, or that has no extent, gets no label. A Side outside 1 to 4
        ' leaves str empty and nothing is drawn.
        If Lengt > 0 Then
            Select Case side
                Case 1
                    ' Sides 1 and 3 lie along X, and sides 2 and 4 lie along Y. Example: X1 30 and
                    ' X2 80 on side 1 give "Length: 50 " plus UnitTxt, then Start 30, End 80 and
                    ' the caption on the following lines.
                    If (TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X1 < TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X2) Then
                        str = "Length: " & CStr(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X2 - TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X1) & " " & Common.CommonAtt.UnitTxt & ControlChars.NewLine & "Start: " & CStr(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X1) & ControlChars.NewLine & "End: " & CStr(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X2) & ControlChars.NewLine & "Caption: " & TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Caption
                    Else
                        str = "Length: " & CStr(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X2 - TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X1) & " " & Common.CommonAtt.UnitTxt & ControlChars.NewLine & "Start: " & CStr(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X2) & ControlChars.NewLine & "End: " & CStr(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X1) & ControlChars.NewLine & "Caption: " & TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Caption
                    End If
                Case 3
                    If (TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X1 < TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X2) Then
                        str = "Length: " & CStr(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X2 - TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X1) & " " & Common.CommonAtt.UnitTxt & ControlChars.NewLine & "Start: " & CStr(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X1) & ControlChars.NewLine & "End: " & CStr(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X2) & ControlChars.NewLine & "Caption: " & TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Caption
                    Else
                        str = "Length: " & CStr(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X2 - TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X1) & " " & Common.CommonAtt.UnitTxt & ControlChars.NewLine & "Start: " & CStr(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X2) & ControlChars.NewLine & "End: " & CStr(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).X1) & ControlChars.NewLine & "Caption: " & TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Caption
                    End If
                Case 2
                    If (TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y1 < TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y2) Then
                        str = "Length: " & CStr(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y2 - TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y1) & " " & Common.CommonAtt.UnitTxt & ControlChars.NewLine & "Start: " & CStr(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y1) & ControlChars.NewLine & "End: " & CStr(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y2) & ControlChars.NewLine & "Caption: " & TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Caption
                    Else
                        str = "Length: " & CStr(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y2 - TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y1) & " " & Common.CommonAtt.UnitTxt & ControlChars.NewLine & "Start: " & CStr(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y2) & ControlChars.NewLine & "End: " & CStr(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y1) & ControlChars.NewLine & "Caption: " & TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Caption
                    End If
                Case 4
                    If (TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y1 < TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y2) Then
                        str = "Length: " & CStr(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y2 - TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y1) & " " & Common.CommonAtt.UnitTxt & ControlChars.NewLine & "Start: " & CStr(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y1) & ControlChars.NewLine & "End: " & CStr(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y2) & ControlChars.NewLine & "Caption: " & TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Caption
                    Else
                        str = "Length: " & CStr(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y2 - TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y1) & " " & Common.CommonAtt.UnitTxt & ControlChars.NewLine & "Start: " & CStr(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y2) & ControlChars.NewLine & "End: " & CStr(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Y1) & ControlChars.NewLine & "Caption: " & TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(Xloop).Caption
                    End If
            End Select


            ' Each case places the label beside its strip and ends with ResetTransform, so the
            ' rotation used for sides 2 and 4 does not carry into later drawing on the same
            ' Graphics.
            Select Case side
                Case 1
                    sizeF = CrackStringSize(g, str, StrFrmt)
                    recF.Width = sizeF.Width
                    recF.Height = sizeF.Height
                    recF.X = SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect.X
                    ' The side 1 strip starts at the plate's top edge and is 20 px tall, so the
                    ' label starts 24 px below that edge.
                    recF.Y = SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect.Bottom + 4
                    g.DrawString(str, CrackFont, CrackBrush, recF, StrFrmt)
                    g.ResetTransform()
                Case 2
                    sizeF = CrackStringSize(g, str, StrFrmt)

                    recF.Width = sizeF.Width
                    recF.Height = sizeF.Height
                    recF.X = 0
                    recF.Y = 4
                    ' After a 90 degree rotation, local X points down the screen and local Y
                    ' points left, so the text runs downward. With the strip at Right - 20 and
                    ' text height h, the label spans screen X from Right + 1 to Right + h + 1,
                    ' just outside the right edge. Example: Right 500 and h 60 give 501 to 561.
                    g.TranslateTransform(SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect.X + sizeF.Height + 25, CSng(SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect.Top))
                    g.RotateTransform(90)
                    g.DrawString(str, CrackFont, CrackBrush, recF, StrFrmt)
                    g.ResetTransform()
                Case 3
                    Dim sizeFa As SizeF
                    sizeFa = CrackStringSize(g, str, StrFrmt)
                    recF.X = SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect.X
                    ' Side 3 strips sit on the bottom edge, so the label is placed its own height
                    ' plus 4 px above the strip.
                    recF.Y = SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect.Top - sizeFa.Height - 4
                    recF.Width = sizeFa.Width
                    recF.Height = sizeFa.Height
                    g.DrawString(str, CrackFont, CrackBrush, recF, StrFrmt)
                    g.ResetTransform()
                Case 4

                    Dim sizeFa As SizeF
                    sizeFa = CrackStringSize(g, str, StrFrmt)
                    ' A -90 rotation makes local X point up and local Y point right, so the text
                    ' reads upward from the strip's bottom. The box width is the plate height and
                    ' its height is the measured text width. With the strip at Left, the box
                    ' starts at screen X Left - h - 1 for text height h; Left 100 and h 60 give
                    ' 39.
                    recF.Width = SinglePlateStruct.PlateCoor.PlateDimens.Height
                    recF.Height = sizeFa.Width
                    recF.X = 0
                    recF.Y = 4
                    g.TranslateTransform(SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect.Right - sizeFa.Height - 25, CSng(SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect.Bottom))
                    g.RotateTransform(-90)
                    g.DrawString(str, CrackFont, CrackBrush, recF, StrFrmt)
                    g.ResetTransform()
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Measures str in CrackFont with the plate's pixel width and height as the layout bounds, so
    ''' lines wrap at the plate width before the size is returned.
    ''' </summary>
    Private Function CrackStringSize(ByVal g As Graphics, ByVal str As String, ByVal StrFrmt As StringFormat) As SizeF
        Dim VacD As New SinglePlateStruct
        Dim size As New SizeF
        size.Height = SinglePlateStruct.PlateCoor.PlateDimens.Height
        size.Width = SinglePlateStruct.PlateCoor.PlateDimens.Width
        Return g.MeasureString(str, CrackFont, size, StrFrmt)
    End Function

    ''' <summary>
    ''' Converts a pixel X into a distance in plate units from the reference corner's vertical edge,
    ''' rounded to 2 places, with the same formulas as TrackVacPlateMouse. It returns 0 when x is
    ''' outside the plate, when PlateRef is none of the four codes, or when anything throws. A
    ''' result of 0 therefore cannot tell a point on the reference edge from a miss.
    ''' </summary>
    Public Function VacMouseMoveX(ByVal x As Double) As Double
        Try
            Dim SPlate As New SinglePlateStruct
            Dim PlateRef As String = SinglePlateStruct.PlateCoor.PlateRef
            If x >= SinglePlateStruct.PlateCoor.PlateDimens.Left Then

                If x <= SinglePlateStruct.PlateCoor.PlateDimens.Right Then

                    Select Case PlateRef


                        Case "BR"
                            Return -Math.Round(x / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Left / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Width / SinglePlateStruct.PlateCoor.Scale, 2)

                        Case "TR"


                            Return -Math.Round(x / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Left / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Width / SinglePlateStruct.PlateCoor.Scale, 2)
                        Case "BL"

                            Return Math.Round(x / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Left / SinglePlateStruct.PlateCoor.Scale, 2)

                        Case "TL"

                            Return Math.Round(x / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Left / SinglePlateStruct.PlateCoor.Scale, 2)

                    End Select

                End If

            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Same conversion for Y: up from the bottom edge for BR and BL, down from the top edge for TR
    ''' and TL. The result is assigned to the function name, so a miss again gives 0. SB.Update()
    ''' runs on every call that does not throw.
    ''' </summary>
    Public Function VacMouseMoveY(ByVal y As Double) As Double
        Try
            Dim SPlate As New SinglePlateStruct
            Dim PlateRef As String = SinglePlateStruct.PlateCoor.PlateRef
            If y >= SinglePlateStruct.PlateCoor.PlateDimens.Top Then

                If y <= SinglePlateStruct.PlateCoor.PlateDimens.Bottom Then



                    Select Case PlateRef

                        Case "BR"

                            VacMouseMoveY = -Math.Round(y / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Top / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Height / SinglePlateStruct.PlateCoor.Scale, 2)
                        Case "BL"

                            VacMouseMoveY = -Math.Round(y / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Top / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Height / SinglePlateStruct.PlateCoor.Scale, 2)
                        Case "TR"

                            VacMouseMoveY = Math.Round(y / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Top / SinglePlateStruct.PlateCoor.Scale, 2)
                        Case "TL"

                            VacMouseMoveY = Math.Round(y / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Top / SinglePlateStruct.PlateCoor.Scale, 2)

                    End Select

                End If

            End If
            SB.Update()
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Looks up the cell under Common.CommonAtt.VacMouse and stores it in MaxInfo. The 1-based row
    ''' and plate go to Common.CommonAtt.VacRow and VacPlate, which are 0 and 0 when no plate is
    ''' hit. Pixel positions divided by Scale are then written to the status bar.
    ''' </summary>
    Public Sub VacMouseMoveThread()
        Dim row As Integer
        Dim Plate As Integer
        Dim cellInfo As Cell = Nothing
        cellInfo = SearchVacRowPlate(Common.CommonAtt.VacMouse)
        Me.MaxInfo = cellInfo
        row = cellInfo.Row
        Plate = cellInfo.Plate
        Common.CommonAtt.VacPlate = Plate
        Common.CommonAtt.VacRow = row
        If Common.CommonAtt.ShowReference = True Then
            ' Distances from RefPosition are made positive, so the readout gives how far the
            ' pointer is from that point but not on which side. Example: pointer X 250,
            ' RefPosition.X 100 and Scale 0.9 give 167.
            Dim cntX As Double = CDbl(Common.CommonAtt.VacMouse.X - Me.RefPosition.X)
            Dim xAxis As Double = Math.Round(cntX / Scale, 0)
            Dim YAxis As Double = Math.Round((Common.CommonAtt.VacMouse.Y - Me.RefPosition.Y) / Scale, 0)
            If YAxis < 0 Then
                YAxis = YAxis * -1
            End If
            If xAxis < 0 Then
                xAxis = xAxis * -1
            End If
            Try
                ' Panel 0 shows X rounded to whole units and Y to one place. The Try around the
                ' status-bar writes keeps a failing panel write inside the method.
                Me.SB.Panels(0).Text = "X:" & Math.Round(Common.CommonAtt.VacMouse.X / Scale, 0) & " mm," & "    Y:" & Math.Round(Common.CommonAtt.VacMouse.Y / Scale, 1) & " " & Common.CommonAtt.UnitTxt
                Me.SB.Panels(1).Text = "Position from current layout posision, X:" & Math.Round(xAxis, 4) & " " & Common.CommonAtt.UnitTxt & ",  Y:" & Math.Round(YAxis, 4) & " " & Common.CommonAtt.UnitTxt
                Me.SB.Panels(2).Text = "Row:" & row & "    Plate:" & Plate

            Catch
            End Try
        Else
            ' Without the reference readout, panel 1 keeps its previous text.
            Try
                Me.SB.Panels(0).Text = "X:" & Math.Round(Common.CommonAtt.VacMouse.X / Scale, 0) & "mm," & "   Y:" & Math.Round(Common.CommonAtt.VacMouse.Y / Scale, 1) & " " & Common.CommonAtt.UnitTxt
                Me.SB.Panels(2).Text = "Row:" & row & "    Plate:" & Plate
            Catch
            End Try
        End If
        cellInfo = Nothing
    End Sub
#End Region
#Region "Circle Value Calculations VAC"


    ''' <summary>
    ''' Finds which of the annular's NoOfPlates equal segments contains the pointer, stores its
    ''' 1-based number in AnnularNumber and returns True. Segment k starts at AngleOffset + k * 360
    ''' / NoOfPlates degrees, clockwise from the top (Sin for X, -Cos for Y). With fewer than 3
    ''' plates, a miss or an exception it returns False; AnnularNumber is reset to 0 only when the
    ''' plate count passes.
    ''' </summary>
    Private Function SearchVACAnnulars(ByVal e As System.Windows.Forms.MouseEventArgs, ByVal ctrl As Control) As Boolean

        Try

            Dim TankData As New TankData
            Dim GraphicsD As New GraphicsData
            Dim RegionCoordinates As New RegionCoordinates
            If TankData.Tank.Annular.NoOfPlates >= 3 Then
                Me.AnnularNumber = 0
                Dim translateX As Double = Common.CommonAtt.XAnnularOffset * Common.CommonAtt.Scale + CentreX - ctrl.Left
                Dim translateY As Double = Common.CommonAtt.YAnnularOffset * Common.CommonAtt.Scale + CentreY - ctrl.Top
                Dim radius As Double
                Dim diameter As Double

                Common.CommonAtt.InnerDiameter = TankData.Tank.Annular.InnerDiameter
                ' The diameter falls back to the tank diameter as in DrawMPIs, but here the text
                ' box is not updated.
                If Common.CommonAtt.InnerDiameter = 0 Or Common.CommonAtt.InnerDiameter = 0 Then
                    Dim InnerDiameterMM As Integer = CInt(GraphicsD.VacTank.TankDiameter)
                    Common.CommonAtt.InnerDiameter = InnerDiameterMM
                    diameter = InnerDiameterMM
                Else
                    diameter = TankData.Tank.Annular.InnerDiameter * Scale
                End If

                ' radius is set to half the diameter, and the ring spans from it inward by
                ' thickness.
                radius = (diameter / 2)
                Dim RectFInner As New Rectangle
                RectFInner.X = CInt(-radius + translateX)
                RectFInner.Y = CInt(-radius + translateY)
                RectFInner.Width = CInt(diameter)
                RectFInner.Height = CInt(diameter)

                Dim annularOffset As Integer = CInt(TankData.Tank.Annular.AngleOffset)
                ' thickness converts the annular width to pixels, and AngleOffset is rounded to a
                ' whole degree by CInt. The sweep cannot divide by zero because NoOfPlates is at
                ' least 3 here. Example: 8 plates with offset 0 give 45 degree segments starting
                ' at 0, 45, 90 and so on.
                Dim thickness As Integer = CInt(TankData.Tank.Annular.Width * Scale)
                Dim noOfAnnulars As Integer = 0
                noOfAnnulars = TankData.Tank.Annular.NoOfPlates
                Dim annularSweep As Double = 360 / noOfAnnulars
                Dim startAng As Double = 0 + annularOffset

                Dim gp2 As New Drawing2D.GraphicsPath
                Dim segment As Integer, sx As Integer, sy As Integer, ex As Integer, ey As Integer
                Dim innerX As Integer, innerY As Integer, innerEX As Integer, innerEY As Integer
                Dim startRad As Double, endRad As Double
                For segment = 0 To noOfAnnulars - 1
                    startRad = startAng * (Math.PI / 180)
                    ' sx/sy and innerEX/innerEY lie on the full radius at the start and end
                    ' angles, while innerX/innerY and ex/ey lie thickness pixels further in. The
                    ' figure is closed by a straight chord between the two inner points instead of
                    ' an inner arc, so points between that chord and the inner circle also count
                    ' as inside.
                    sx = CInt(translateX + (radius) * Math.Sin(startRad))
                    sy = CInt(translateY - (radius) * Math.Cos(startRad))
                    innerX = CInt(translateX + (radius - thickness) * Math.Sin(startRad))
                    innerY = CInt(translateY - (radius - thickness) * Math.Cos(startRad))
                    endRad = (startAng + annularSweep) * (Math.PI / 180)
                    ex = CInt(translateX + (radius - thickness) * Math.Sin(endRad))
                    ey = CInt(translateY - (radius - thickness) * Math.Cos(endRad))
                    innerEX = CInt(translateX + (radius) * Math.Sin(endRad))
                    innerEY = CInt(translateY - (radius) * Math.Cos(endRad))
                    gp2.StartFigure()
                    gp2.AddLine(innerX, innerY, sx, sy)
                    ' 57.295779513082323 is 180/π, so this turns the start back into degrees and
                    ' subtracts 90 to move the GDI+ origin at 3 o'clock to the top.
                    gp2.AddArc(RectFInner, Convert.ToSingle((startRad * 57.295779513082323) - 90), Convert.ToSingle(annularSweep))
                    gp2.AddLine(innerEX, innerEY, ex, ey)
                    gp2.AddLine(innerX, innerY, ex, ey)
                    gp2.CloseFigure()
                    ' gp2 is never reset, so IsVisible tests every figure added so far, not only
                    ' this segment.
                    Dim isInside As Boolean = gp2.IsVisible(e.X, e.Y)
                    If isInside Then
                        AnnularNumber = segment + 1
                        Return isInside
                    End If
                    startAng += annularSweep
                Next segment
            End If
        Catch
        End Try
    End Function
#End Region
#Region "Draw the When ScrollBars On When Zoomed In VAC"
    ''' <summary>
    ''' Tests whether the pointer lies in any MPI arc figure, built the same way as the arcs in
    ''' DrawMPIs with the circle grown by 10 px. IsVisible tests the filled interior, which is the
    ''' area between each arc and the chord joining its ends, not the 9 px red stroke. A hit on
    ''' entry 0 returns False, and a hit on a later entry returns True. A miss, a missing MPI array
    ''' or fewer than 3 annular plates also return False.
    ''' </summary>
    Public Function MPIsegment(ByVal e As System.Windows.Forms.MouseEventArgs, ByVal ctrl As Control) As Boolean
        Dim TankD As New TankData
        Dim GraphicsD As New GraphicsData
        Dim Region As New RegionCoordinates


        If TankD.Tank.Annular.NoOfPlates >= 3 Then
            Me.AnnularNumber = 0
            Dim Xoffset As Double = Common.CommonAtt.XAnnularOffset * Scale + CentreX - ctrl.Left
            Dim Yoffset As Double = Common.CommonAtt.YAnnularOffset * Scale + CentreY - ctrl.Top
            Dim radius As Double
            Dim diameter As Double
            Common.CommonAtt.InnerDiameter = TankD.Tank.Annular.InnerDiameter
            If Common.CommonAtt.InnerDiameter = 0 Or Common.CommonAtt.InnerDiameter = 0 Then
                Dim InnerDiameterMM As Integer = CInt(GraphicsD.VacTank.TankDiameter)
                Common.CommonAtt.InnerDiameter = InnerDiameterMM
                diameter = InnerDiameterMM
                Common.CommonAtt.InnerDTextBox.Text = CStr(Math.Round(InnerDiameterMM / Scale, 0))
            Else
                diameter = TankD.Tank.Annular.InnerDiameter * Scale
            End If
            radius = diameter / 2
            Dim RectFInner As New RectangleF
            RectFInner.X = -radius + Xoffset
            RectFInner.Y = -radius + Yoffset
            RectFInner.Width = diameter
            RectFInner.Height = diameter

            ' A Nothing MPI array throws on Length; the Catch turns that into a return of False.
            Dim loopend As Integer
            Try
                loopend = TankD.Tank.Annular.MPI.Length - 1
            Catch
                Return False
            End Try

            Dim I As Integer
            Dim ang As Double
            Dim SweepANgle As Double
            Dim gp As New System.Drawing.Drawing2D.GraphicsPath
            Dim RectF As New RectangleF
            RectF.X = -radius + Xoffset - 10
            RectF.Y = -radius + Yoffset - 10
            RectF.Width = diameter + 20
            RectF.Height = diameter + 20
            Dim Pen As New Pen(Color.Red, 9)

            For I = 0 To loopend
                gp.Reset()
                ang = ConvertAng(TankD.Tank.Annular.MPI(I).StartAngle)
                ConvertAng(TankD.Tank.Annular.MPI(I).EndAngle)
                SweepANgle = TankD.Tank.Annular.MPI(I).SweepAngle
                ' Example: start 0 converts to 270, and a 120 degree sweep becomes 270 to 360 and
                ' then 0 to 30 in one figure, matching DrawMPIs.
                If ang + SweepANgle > 360 Then
                    gp.AddArc(RectF, CSng(ang), CSng(360 - ang))
                    gp.AddArc(RectF, 0, CSng(SweepANgle - (360 - ang)))
                Else
                    gp.AddArc(RectF, CSng(ang), CSng(SweepANgle))
                End If
                Dim result As Boolean = gp.IsVisible(e.X, e.Y)
                If result Then
                    ' Entry 0 counts as a miss even when the pointer is inside it, and the loop
                    ' stops there, so a later entry covering the same point is never tested.
                    If I = 0 Then
                        Return False
                    End If
                    Return True
                End If
            Next I
        End If
    End Function
#End Region
#Region "Find out if mouse pointer is outside the tank for displaying VAC"
    ''' <summary>
    ''' Returns True when the pointer lies inside the circle of the annular inner diameter, centred
    ''' as in MPIsegment. It returns False outside that circle or when the annular has fewer than 3
    ''' plates. The circle is not grown by 10 px, so it is smaller than the rectangle used by
    ''' MPIsegment and DrawMPIs.
    ''' </summary>
    Public Function OutSideTankRing(ByVal e As System.Windows.Forms.MouseEventArgs, ByVal ctrl As PictureBox) As Boolean
        Dim TankD As New TankData
        Dim GraphicsD As New GraphicsData
        Dim Region As New RegionCoordinates
        If TankD.Tank.Annular.NoOfPlates >= 3 Then
            Me.AnnularNumber = 0
            Dim Xoffset As Double = Common.CommonAtt.XAnnularOffset * Scale + CentreX - ctrl.Left
            Dim Yoffset As Double = Common.CommonAtt.YAnnularOffset * Scale + CentreY - ctrl.Top
            Dim radius As Double
            Dim diameter As Double
            Common.CommonAtt.InnerDiameter = TankD.Tank.Annular.InnerDiameter
            If Common.CommonAtt.InnerDiameter = 0 Or Common.CommonAtt.InnerDiameter = 0 Then
                Dim InnerDiameterMM As Integer = CInt(GraphicsD.VacTank.TankDiameter)
                Common.CommonAtt.InnerDiameter = InnerDiameterMM
                diameter = InnerDiameterMM
                Common.CommonAtt.InnerDTextBox.Text = CStr(Math.Round(InnerDiameterMM / Scale, 0))
            Else
                diameter = TankD.Tank.Annular.InnerDiameter * Scale
            End If
            radius = diameter / 2

            Dim RectF As New RectangleF
            RectF.X = -radius + Xoffset
            RectF.Y = -radius + Yoffset
            RectF.Width = diameter
            RectF.Height = diameter
            Dim g As Graphics = ctrl.CreateGraphics()
            g.Dispose()
            Dim gp As New System.Drawing.Drawing2D.GraphicsPath
            ' Example: diameter 900 with the centre at (500, 400) puts (500, 845) inside and (500,
            ' 851) outside, since the circle's bottom is at 850.
            gp.AddEllipse(RectF)
            Return gp.IsVisible(e.X, e.Y)

        End If
    End Function
#End Region
#Region "Calculate the Angle of the annular segment"
    ''' <summary>
    ''' Returns the angle of (x, y) around (OX, OY) in whole degrees, clockwise from straight up. It
    ''' uses the law of cosines in the triangle formed by the centre, the point and A, the middle of
    ''' the top of ArcREct. Half the rectangle's width is taken as the distance from the centre to
    ''' A, so ArcREct must be a square centred on (OX, OY) for the result to hold.
    ''' </summary>
    Public Function CalcAngle(ByVal x As Double, ByVal y As Double, ByVal OX As Double, ByVal OY As Double, ByVal ArcREct As RectangleF) As Integer

        ' A point straight above or below the centre is settled here. This also sends the centre
        ' itself to 180 before the division by ab further down.
        If x = OX Then

            If y < OY Then
                CalcAngle = 0
            Else
                CalcAngle = 180
            End If

            Exit Function
        End If

        Dim radius As Double = ArcREct.Width / 2.0F
        Dim ab As Double
        Dim oa As Double

        ' Every branch here and in the oa block gives the same Euclidean distance, because each
        ' difference is squared.
        If x >= OX Then

            If y >= OY Then
                ab = Math.Sqrt(Math.Pow(x - OX, 2) + Math.Pow(y - OY, 2))
            Else
                ab = Math.Sqrt(Math.Pow(x - OX, 2) + Math.Pow(OY - y, 2))
            End If

        Else
            If y >= OY Then

                ab = Math.Sqrt(Math.Pow(OX - x, 2) + Math.Pow(y - OY, 2))

            Else

                ab = Math.Sqrt(Math.Pow(OX - x, 2) + Math.Pow(OY - y, 2))

            End If

        End If

        Dim OAX As Double = OX
        Dim OAY As Double = ArcREct.Y




        If x >= OAX Then

            If y >= OY Then

                oa = Math.Sqrt(Math.Pow(x - OAX, 2) + Math.Pow(y - OAY, 2))

            Else

                oa = Math.Sqrt(Math.Pow(x - OAX, 2) + Math.Pow(OAY - y, 2))

            End If

        Else
            If y >= OY Then

                oa = Math.Sqrt(Math.Pow(OAX - x, 2) + Math.Pow(y - OAY, 2))

            Else

                oa = Math.Sqrt(Math.Pow(OAX - x, 2) + Math.Pow(OAY - y, 2))

            End If

        End If


        ' The cosine of the angle at the centre is (r² + ab² - oa²) / (2·r·ab). Example: centre
        ' (100, 100), ArcREct 100 wide at Y 50 and point (150, 100) give ab 50, oa 70.71, cosine 0
        ' and angle 90. The point (50, 100) also gives 90 here and becomes 270 below.
        CalcAngle = CInt(Math.Acos(((Math.Pow(radius, 2) + Math.Pow(ab, 2) - Math.Pow(oa, 2)) / (2 * radius * ab))) * (180 / Math.PI))

        ' Acos only gives 0 to 180, so points left of the centre are mirrored into 180 to 360 to
        ' keep the angle clockwise from the top.
        If x <= OX Then

            CalcAngle = 360 - CalcAngle

        End If

    End Function
#End Region
    ''' <summary>
    ''' Scans the plate rectangles in GraphicsData.VacTank row by row and returns the first plate
    ''' that contains the pointer, with a 1-based Row and Plate. When Common.CommonAtt.ShowMaxTrack
    ''' is set, it also fills Track and MaxLoss from the transverse (TransArr) or track (TrackArr)
    ''' rectangle under the pointer. Nothing is searched unless Common.CommonAtt.LoadFlag is True,
    ''' and a miss or an exception returns an empty Cell.
    ''' </summary>
    Public Function SearchVacRowPlate(ByVal e As System.Windows.Forms.MouseEventArgs) As Cell
        Dim row As Integer
        Dim plate As Integer
        Dim cellInfo As Cell = Nothing
        Dim max As Integer
        Dim countx As Integer
        Dim loss As Integer
        Dim maxLoopY As Integer
        Dim TrackLoop As Integer
        Dim MaxDefectLoops As Integer

        Try

            If Common.CommonAtt.LoadFlag = True Then
                Dim Tank As New TankData
                Dim yPos As Integer = e.Y

                Dim GraphicsD As New GraphicsData


                ' The row count comes from TankData.Tank, but the rectangles come from
                ' GraphicsData.VacTank. If VacTank has fewer rows, or a row has no PlateArr, the
                ' exception ends the whole row scan.
                For row = 0 To Tank.Tank.Row.Length - 1
                    Try
                        maxLoopY = GraphicsD.VacTank.Row(row).PlateArr.Length - 1
                    Catch
                        Exit For
                    End Try
                    For plate = 0 To maxLoopY

                        If e.Y >= GraphicsD.VacTank.Row(row).PlateArr(plate).PlateRect.Top Then
                            If e.Y <= GraphicsD.VacTank.Row(row).PlateArr(plate).PlateRect.Bottom Then
                                ' Row is written as soon as the pointer is within the plate's
                                ' height, but cellInfo is returned only after the X test also
                                ' passes. If no plate matches, the function ends without returning
                                ' cellInfo, so the caller gets an empty Cell and this Row is lost.
                                cellInfo.Row = row + 1

                                If e.X >= GraphicsD.VacTank.Row(row).PlateArr(plate).PlateRect.Left Then
                                    If e.X <= GraphicsD.VacTank.Row(row).PlateArr(plate).PlateRect.Right Then
                                        cellInfo.Plate = plate + 1
                                        ' A transverse hit returns at once with the highest Loss
                                        ' among its TransDefect entries; for example, losses 5, 12
                                        ' and 7 give MaxLoss 12. A missing TransArr sets the loop
                                        ' bound to -1, so that loop is skipped.
                                        If Common.CommonAtt.ShowMaxTrack = True Then
                                            Try
                                                MaxDefectLoops = GraphicsD.VacTank.Row(row).PlateArr(plate).TransArr.Length - 1
                                            Catch
                                                MaxDefectLoops = -1
                                            End Try
                                            For countx = 0 To MaxDefectLoops
                                                If e.X >= GraphicsD.VacTank.Row(row).PlateArr(plate).TransArr(countx).TransRect.Left Then
                                                    If e.X <= GraphicsD.VacTank.Row(row).PlateArr(plate).TransArr(countx).TransRect.Right Then
                                                        If e.Y >= GraphicsD.VacTank.Row(row).PlateArr(plate).TransArr(countx).TransRect.Top Then
                                                            If e.Y <= GraphicsD.VacTank.Row(row).PlateArr(plate).TransArr(countx).TransRect.Bottom Then
                                                                cellInfo.Track = CStr(countx + 1)
                                                                Dim i2 As Integer
                                                                Try
                                                                    Dim maxdefectsloops As Integer = GraphicsD.VacTank.Row(row).PlateArr(plate).TransArr(countx).TransDefect.Length - 1
                                                                    For i2 = 0 To maxdefectsloops
                                                                        Try
                                                                            loss = GraphicsD.VacTank.Row(row).PlateArr(plate).TransArr(countx).TransDefect(i2).Loss
                                                                            If loss > max Then
                                                                                max = loss

                                                                            End If
                                                                        Catch
                                                                        End Try
                                                                    Next
                                                                    cellInfo.MaxLoss = max
                                                                Catch
                                                                End Try

                                                                Return cellInfo

                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            Next
                                            Try
                                                ' A track hit does not stop the scan, unlike the
                                                ' transverse loop. Later tracks that also contain
                                                ' the pointer overwrite Track, and max is never
                                                ' reset, so MaxLoss is the largest loss over all
                                                ' matching tracks. A track with no TrackDefect array
                                                ' throws out of the whole loop into this Try.
                                                For TrackLoop = 0 To GraphicsD.VacTank.Row(row).PlateArr(plate).TrackArr.Length - 1
                                                    If e.X >= GraphicsD.VacTank.Row(row).PlateArr(plate).TrackArr(TrackLoop).Rect.X Then
                                                        If e.X <= GraphicsD.VacTank.Row(row).PlateArr(plate).TrackArr(TrackLoop).Rect.Right Then
                                                            If e.Y >= GraphicsD.VacTank.Row(row).PlateArr(plate).TrackArr(TrackLoop).Rect.Y Then
                                                                If e.Y <= GraphicsD.VacTank.Row(row).PlateArr(plate).TrackArr(TrackLoop).Rect.Bottom Then
                                                                    cellInfo.Track = CStr(TrackLoop + 1)
                                                                    For MaxDefectLoops = 0 To GraphicsD.VacTank.Row(row).PlateArr(plate).TrackArr(TrackLoop).TrackDefect.Length - 1
                                                                        Try
                                                                            loss = GraphicsD.VacTank.Row(row).PlateArr(plate).TrackArr(TrackLoop).TrackDefect(MaxDefectLoops).Loss
                                                                            If loss > max Then
                                                                                max = loss
                                                                            End If
                                                                        Catch
                                                                        End Try
                                                                    Next

                                                                    cellInfo.MaxLoss = max
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                Next TrackLoop
                                            Catch

                                            End Try
                                        End If
                                        ' Reached for any plate hit, with or without ShowMaxTrack.
                                        ' Track stays empty and MaxLoss stays 0 when no rectangle
                                        ' matched.
                                        Return cellInfo

                                    End If
                                End If
                            End If
                        End If

                    Next plate

                Next row
            End If
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds SinglePlateStruct.PlateCoor.Vacs with one 20 px strip per entry in the current
    ''' plate's Vacuum array, laid along the edge named by Side (1 top, 2 right, 3 bottom, 4 left).
    ''' Positions along the edge are measured from the reference corner in PlateRef, as in
    ''' VacMouseMoveX and VacMouseMoveY, and converted to pixels with DistanceToVacValues. An entry
    ''' whose PlateRef or Side matches no case keeps an empty rectangle. There is no Try, so a
    ''' missing Vacuum array throws to the caller.
    ''' </summary>
    Public Sub SetCoorVac()
        Dim VacD As New SinglePlateStruct
        Dim TankD As New TankData
        Dim PlateS = SinglePlateStruct.PlateCoor
        Dim wid As Integer = 20
        Dim HEI As Integer = 0
        Dim J As Integer
        Dim vacLength As Integer = TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum.Length - 1
        Dim L As Integer
        ' The array is replaced on every call. An empty Vacuum array gives an empty Vacs array,
        ' because the upper bound is then -1.
        SinglePlateStruct.PlateCoor.Vacs = New SinglePlateStruct.Vacs(vacLength) {}
        ' The plate edges are rounded to whole pixels once here, and every strip is placed
        ' relative to them.
        Dim Top As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Top)
        Dim Left As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Left)
        Dim right As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Right)
        Dim Bottom As Integer = CInt(SinglePlateStruct.PlateCoor.PlateDimens.Bottom)
        Dim plateRef As String
        Dim Side As Integer


        'Top end bottom sides are width values, left and right are top bottom values
        For J = 0 To vacLength

            plateRef = SinglePlateStruct.PlateCoor.PlateRef
            Side = TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).Side
            ' For BL and TL, X is measured from the left edge (X = Left + d(X1)); for BR and TR it
            ' is measured from the right edge (X = Right - d(X2)). For BL and BR, Y is measured up
            ' from the bottom (Y = Bottom - d(Y2)); for TR and TL it is measured down from the top
            ' (Y = Top + d(Y1)).
            Select Case plateRef

                Case "BL"


                    Select Case Side
                        Case 1
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.X = CInt((Left + DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).X1)))
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Y = Top
                            ' Width is d(X2) - d(X1), so it is positive only when X2 > X1.
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Width = CInt(DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).X2) - DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).X1))
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Height = wid
                        Case 2
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.X = (right - wid)
                            ' Example for the bottom-based Y: Bottom 400, plate Scale 2, Y1 5 and
                            ' Y2 25 give Y 350 and Height 40. The strip then covers 10 to 50 px
                            ' above the bottom edge.
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Y = CInt(Bottom - DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).Y2))
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Width = wid
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Height = CInt(DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).Y2) - DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).Y1))
                        Case 3
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.X = CInt(Left + DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).X1))
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Y = Bottom - wid
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Width = CInt(DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).X2) - DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).X1))
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Height = wid
                        Case 4
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.X = Left
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Y = CInt(Bottom - DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).Y2))
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Width = wid
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Height = CInt(DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).Y2) - DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).Y1))

                    End Select


                Case "BR"

                    Select Case Side
                        Case 1
                            ' Example: Right 500, plate Scale 2, X1 10 and X2 40 give X 420 and
                            ' Width 60. The strip then covers 20 to 80 px from the right edge.
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.X = CInt(right - DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).X2))
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Y = Top
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Width = CInt(DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).X2) - DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).X1))
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Height = wid
                        Case 2
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.X = (right - wid)
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Y = CInt(Bottom - DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).Y2))
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Width = wid
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Height = CInt(DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).Y2) - DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).Y1))
                        Case 3
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.X = CInt(right - DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).X2))
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Y = Bottom - wid
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Width = CInt(DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).X2) - DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).X1))
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Height = wid
                        Case 4
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.X = Left
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Y = CInt(Bottom - DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).Y2))
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Width = wid
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Height = CInt(DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).Y2) - DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).Y1))

                    End Select


                Case "TR"

                    Select Case Side
                        Case 1
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.X = CInt(right - DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).X2))
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Y = Top
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Width = CInt(DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).X2) - DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).X1))
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Height = wid
                        Case 2
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.X = (right - wid)
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Y = CInt(Top + DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).Y1))
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Width = wid
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Height = CInt(DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).Y2) - DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).Y1))
                        Case 3
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.X = CInt(right - DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).X2))
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Y = Bottom - wid
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Width = CInt(DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).X2) - DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).X1))
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Height = wid
                        Case 4
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.X = Left
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Y = CInt(Top + DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).Y1))
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Width = wid
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Height = CInt(DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).Y2) - DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).Y1))

                    End Select

                Case "TL"
                    Select Case Side
                        Case 1
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.X = CInt(Left + DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).X1))
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Y = Top
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Width = CInt(DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).X2) - DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).X1))
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Height = wid
                        Case 2
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.X = (right - wid)
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Y = CInt(Top + DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).Y1))
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Width = wid
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Height = CInt(DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).Y2) - DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).Y1))
                        Case 3
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.X = CInt(Left + DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).X1))
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Y = Bottom - wid
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Width = CInt(DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).X2) - DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).X1))
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Height = wid
                        Case 4
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.X = Left
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Y = CInt(Top + DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).Y1))
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Width = wid
                            SinglePlateStruct.PlateCoor.Vacs(J).Rect.Height = CInt(DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).Y2) - DistanceToVacValues(TankD.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(J).Y1))

                    End Select


            End Select
        Next

    End Sub


    ''' <summary>
    ''' Converts a plate distance to pixels by multiplying it by the plate's Scale, the inverse of
    ''' the division done in VacMouseMoveX and VacMouseMoveY; 25 at Scale 2 gives 50.
    ''' </summary>
    Public Function DistanceToVacValues(ByVal distance As Double) As Double
        Dim VacD As New SinglePlateStruct

        Return SinglePlateStruct.PlateCoor.Scale * distance
    End Function
#Region "Draw VacRect When Mouse Down"
    ''' <summary>
    ''' Draws the bar being dragged along the edge band that LocateRectSide chose, straight onto PB.
    ''' It clips the cursor to that band and erases, from BarePlate, the part the pointer has moved
    ''' over since the last call. It then redraws the band outline and fills the bar from the drag
    ''' start (Form1.VacMouseXStart or VacMouseYStart) to the pointer. Sides 1 and 3 run along X at
    ''' the band's Y; sides 2 and 4 run along Y at the band's X.
    ''' </summary>
    Public Sub DrawVacCrack()
        ' Clipping the cursor to the band's screen rectangle keeps VacMouse inside the band while
        ' dragging, so the bar cannot leave the chosen edge. Prevrect is in PB's client
        ' coordinates, hence RectangleToScreen.
        Cursor.Clip = PB.RectangleToScreen(Prevrect)

        Dim g As Graphics = PB.CreateGraphics
        Dim newRec As New Rectangle
        Dim widthVac As Integer = 20
        Dim Changethis As New SinglePlateStruct

        Dim eraseRect As New Rectangle
        Select Case Prevside
            Case 1
                'draw the corresponding crack from mouse down to current mouse position
                newRec.X = Form1.VacMouseXStart
                newRec.Y = (Prevrect.Y)
                newRec.Width = (VacMouse.X - Form1.VacMouseXStart)
                ' Dragging left of the start flips the rectangle so its Width stays positive.
                ' Example: start 200 and pointer 150 give X 150 and Width 50.
                If newRec.Width < 0 Then
                    newRec.X = VacMouse.X
                    newRec.Width = Form1.VacMouseXStart - VacMouse.X
                End If
                newRec.Height = widthVac
                Try
                    ' eraseRect spans the pointer's last and current positions on the drag axis.
                    ' Copying that part of BarePlate back erases the fill left over when the drag
                    ' shrinks. On the first move PrevMouse is Nothing, so the exception is caught
                    ' and eraseRect stays empty.
                    If PrevMouse.X < VacMouse.X Then
                        eraseRect.X = PrevMouse.X
                        eraseRect.Width = VacMouse.X - PrevMouse.X
                    Else
                        eraseRect.X = VacMouse.X
                        eraseRect.Width = PrevMouse.X - VacMouse.X
                    End If
                    eraseRect.Y = newRec.Y
                    eraseRect.Height = newRec.Height
                Catch ex As Exception

                End Try

            Case 2
                newRec.X = Prevrect.X
                newRec.Y = Form1.VacMouseYStart
                newRec.Width = widthVac
                newRec.Height = VacMouse.Y - Form1.VacMouseYStart
                If newRec.Height < 0 Then
                    newRec.Y = VacMouse.Y
                    newRec.Height = Form1.VacMouseYStart - VacMouse.Y
                End If
                Try
                    If PrevMouse.Y < VacMouse.Y Then
                        eraseRect.Y = PrevMouse.Y
                        eraseRect.Height = VacMouse.Y - PrevMouse.Y
                    Else
                        eraseRect.Y = VacMouse.Y
                        eraseRect.Height = PrevMouse.Y - VacMouse.Y
                    End If
                    eraseRect.X = newRec.X
                    eraseRect.Width = newRec.Width
                Catch ex As Exception

                End Try

            Case 3

                newRec.X = Form1.VacMouseXStart
                newRec.Y = (Prevrect.Y)
                newRec.Width = (VacMouse.X - Form1.VacMouseXStart)
                If newRec.Width < 0 Then
                    newRec.X = VacMouse.X
                    newRec.Width = Form1.VacMouseXStart - VacMouse.X
                End If
                newRec.Height = widthVac
                Try
                    If PrevMouse.X < VacMouse.X Then
                        eraseRect.X = PrevMouse.X
                        eraseRect.Width = VacMouse.X - PrevMouse.X
                    Else
                        eraseRect.X = VacMouse.X
                        eraseRect.Width = PrevMouse.X - VacMouse.X
                    End If
                    eraseRect.Y = newRec.Y
                    eraseRect.Height = newRec.Height
                Catch ex As Exception

                End Try
            Case 4
                'draw the corresponding crack from mouse down to current mouse position
                newRec.X = Prevrect.X
                newRec.Y = Form1.VacMouseYStart
                newRec.Width = widthVac
                newRec.Height = VacMouse.Y - Form1.VacMouseYStart
                If newRec.Height < 0 Then
                    newRec.Y = VacMouse.Y
                    newRec.Height = Form1.VacMouseYStart - VacMouse.Y
                End If
                Try
                    If PrevMouse.Y < VacMouse.Y Then
                        eraseRect.Y = PrevMouse.Y
                        eraseRect.Height = VacMouse.Y - PrevMouse.Y
                    Else
                        eraseRect.Y = VacMouse.Y
                        eraseRect.Height = PrevMouse.Y - VacMouse.Y
                    End If
                    eraseRect.X = newRec.X
                    eraseRect.Width = newRec.Width
                Catch ex As Exception

                End Try
        End Select
        ' The erase runs before the fill. When the pointer moves back toward the start, the strip
        ' it left behind is restored from BarePlate; when it moves forward, the fill below covers
        ' that strip again.
        g.DrawImage(Common.CommonAtt.BarePlate, eraseRect, eraseRect, GraphicsUnit.Pixel)

        g.DrawRectangle(Pens.Black, Prevrect)
        Try
            ' The brush is built from newRec, so the white-to-blue gradient runs left to right:
            ' along the full bar on sides 1 and 3, and across its 20 px width on sides 2 and 4. If
            ' the brush cannot be built, as for a zero-size newRec, the fill is skipped.
            Dim myBrush As New Drawing2D.LinearGradientBrush(newRec, Color.White, Color.Blue, 0)
            g.FillRectangle(myBrush, newRec)
            myBrush.Dispose()
        Catch
        End Try
        ' PrevMouse and PrevScrollVacRect are updated only here, after drawing, so the next call
        ' erases relative to this pointer position.
        PrevMouse = VacMouse
        PrevScrollVacRect = newRec
        g.Dispose()
    End Sub
#End Region
    Public Function LocateRectSide(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        Dim lines As Integer = 4

        Dim i As Integer, x1 As Integer, y1 As Integer
        Dim RangeToHover As Integer = 40
        Dim x2 As Integer, y2 As Integer
        Dim side As Integer
        Dim singlePlate As New SinglePlateStruct
        Dim plateDimens As RectangleF = SinglePlateStruct.PlateCoor.PlateDimens
        Dim g As Graphics = PB.CreateGraphics()
        Dim rec As New Rectangle
        ' Sides are tried top, right, bottom, left, and the fifth pass is reached only when all
        ' four missed. The corner squares beyond the plate belong to no side, because
        ' IsonRectangleSide widens each line only across its length.
        For i = 1 To (lines + 1)
            Select Case i
                Case 1
                    'Top
                    x1 = plateDimens.Left
                    x2 = plateDimens.Right
                    ' Example: Top 100 puts the top line at Y 80 from Left to Right. With the 20
                    ' px tolerance, the pointer counts as over side 1 from Y 60 up to, but not
                    ' including, 100.
                    y1 = plateDimens.Top - (RangeToHover / 2)
                    y2 = y1
                    Form1.HoveringOverSide = True
                Case 2
                    'Right
                    x1 = plateDimens.Right + (RangeToHover / 2)
                    x2 = x1
                    y1 = plateDimens.Top
                    y2 = plateDimens.Bottom
                    Form1.HoveringOverSide = True
                Case 3
                    'Bottom
                    x1 = plateDimens.Left
                    x2 = plateDimens.Right
                    y1 = plateDimens.Bottom + (RangeToHover / 2)
                    y2 = y1
                    Form1.HoveringOverSide = True
                Case 4
                    'Left
                    x1 = plateDimens.Left - (RangeToHover / 2)
                    x2 = x1
                    y1 = plateDimens.Top
                    y2 = plateDimens.Bottom
                    Form1.HoveringOverSide = True
                Case (lines + 1)
                    g.DrawImage(Common.CommonAtt.BarePlate, 0, 0)
                    g.Dispose()
                    Prevside = 0
                    Form1.HoveringOverSide = False
                    Return False
            End Select
            ' The function value is set before each test so that the early Exit Function below
            ' still returns True.
            LocateRectSide = True
            If IsonRectangleSide(e, x1, y1, x2, y2) Then
                ' Staying over the same side returns without repainting, so the outline is not
                ' redrawn on every move along one edge.
                If i = Prevside Then g.Dispose() : Exit Function
                side = i
                Exit For
            End If

        Next i
        Dim MouseRect As New Rectangle
        ' MouseRect is the half of the hover zone that touches the plate. Example: Top 100, Left
        ' 100 and Right 300 give (100, 80, 200, 20) for side 1. Side 2 starts at X = Right, side 3
        ' at Y = Bottom, and side 4 at X = Left - 20.
        Select Case side
            Case 1
                MouseRect.X = x1
                MouseRect.Y = y1

                MouseRect.Width = x2 - x1
                MouseRect.Height = RangeToHover / 2
            Case 2
                MouseRect.X = (x1 - (RangeToHover / 2))
                MouseRect.Y = y1
                MouseRect.Width = RangeToHover / 2
                MouseRect.Height = y2 - y1

            Case 3
                MouseRect.X = x1

                MouseRect.Y = y1 - (RangeToHover / 2)

                MouseRect.Width = x2 - x1
                MouseRect.Height = RangeToHover / 2
            Case 4
                MouseRect.X = x1
                MouseRect.Y = y1
                MouseRect.Width = RangeToHover / 2
                MouseRect.Height = y2 - y1


        End Select
        Prevrect = MouseRect
        ' Repainting BarePlate first removes the outline of the side left behind before the new
        ' one is drawn.
        g.DrawImage(Common.CommonAtt.BarePlate, 0, 0)
        Prevside = side
        g.DrawRectangle(Pens.Black, MouseRect)
        g.Dispose()


    End Function


    ''' <summary>
    ''' Returns True when the point lies within 20 px of the segment, the band a 40 px pen would
    ''' draw along it. Any exception gives False.
    ''' </summary>
    Private Function IsonRectangleSide(ByVal e As System.Windows.Forms.MouseEventArgs, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer) As Boolean
        Try

            ' The sides are level or upright, so the band is a rectangle (libgdiplus's Widen leaves
            ' a single line unchanged).
            Dim band As RectangleF = RectangleF.FromLTRB(Math.Min(x1, x2), Math.Min(y1, y2), Math.Max(x1, x2), Math.Max(y1, y2))
            ' The band grows by 20 px across the line only, so it does not extend past the
            ' segment's ends. For an upright line at X 320 from Y 100 to 250, the band is X 300 to
            ' 340 and Y 100 to 250. Contains includes the left and top edges but not the right and
            ' bottom ones.
            If x1 = x2 Then band.Inflate(20, 0) Else band.Inflate(0, 20)
            Dim result As Boolean = band.Contains(e.X, e.Y)
            If result Then
                Return True
            Else
                Return False
            End If
        Catch
        End Try

    End Function
End Class
