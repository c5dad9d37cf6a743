' Renders one annular plate of a tank floor as a sector of a ring, and maps screen positions back
' to tank coordinates. DrawAnnular is the centre of the flow. It sets the view scale through
' SetScale and computes the four plate corners around a tank centre placed from the control size
' and pan offsets. It then fills track, Nots and defect rectangles into the shared
' SinglePlateStruct.PlateCoor and draws the plate, rulers, tracks, defects, polygons and overlays
' into a bitmap. It leaves the corner positions, the defect origin and the ruler extents in
' CommonAtt and AnnularStruct.AnnPlate, which DrawHScale, DrawVScale, DrawPlateRef, DrawPolygon
' and the mouse mapping read afterwards, so those must follow a DrawAnnular call for the same
' annular. EstimateAnnularPrintScale repeats the corner geometry while shrinking the scale until
' the plate fits a given width.
Imports FloormapVS.Common

Public Class DrawAnnulars
    Private ca1 As Common = New Common
    ''' <summary>
    ''' Black one-pixel pen that outlines the plate path in DrawAnnular after the path has been
    ''' filled.
    ''' </summary>
    Private P As New Pen(Color.Black, 1)

    ''' <summary>
    ''' Track fill used when CommonAtt.Trackfill is on; TBT, built from the transparent track
    ''' colour, is used when it is off. Both colours are read when the instance is built, so a later
    ''' change to the shared colours needs a new instance to take effect.
    ''' </summary>
    Dim TB As New SolidBrush(CommonAtt.TrackColour)
    Dim TBT As New SolidBrush(CommonAtt.TrackColourTransparent)
    ''' <summary>
    ''' Outline pen and hatch fill for Nots rectangles in the track drawing; the hatch fill is only
    ''' applied when Trackfill is on.
    ''' </summary>
    Private NotBorderPen As Pen = Pens.Black
    Private NotBorderBrush As New System.Drawing.Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.DiagonalCross, CommonAtt.NotForeColor, CommonAtt.NotBackColor)
    Dim NotBrush As New System.Drawing.Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.DiagonalCross, CommonAtt.NotForeColor, CommonAtt.NotBackColor)
    ''' <summary>
    ''' Solid fill for the plate area inside the ring-sector path.
    ''' </summary>
    Dim NB As New SolidBrush(CommonAtt.PlateColour)

    'Scale Vars
    Private x As Single
    ''' <summary>
    ''' Ruler tick spacing in millimetres, set by Toggle_Units before each ruler is drawn; units
    ''' holds the suffix appended to every ruler label.
    ''' </summary>
    Private smallStep, largeStep As Single
    Dim units As String

    Structure Mouse
        Dim x As Integer
        Dim y As Integer
    End Structure
    Dim AnnMouse As Mouse

    'Annular View Variables
    Public AnnularScaled As Double

    ''' <summary>
    ''' Bitmap of the last DrawAnnular render, kept between calls; it is disposed and rebuilt on
    ''' each full draw, and callers only receive clones of it.
    ''' </summary>
    Dim BMPAnnular As Bitmap

    ''' <summary>
    ''' Pixel corners of the plate sector, shared by DrawAnnular and EstimateAnnularPrintScale: A
    ''' and D lie on the outer arc, B and C on the inner edge, with A and B on the left side and C
    ''' and D on the right.
    ''' </summary>
    Dim AX As Integer
    Dim AY As Integer
    Dim BX As Integer
    Dim BY As Integer
    Dim CX As Integer
    Dim CY As Integer
    Dim DX As Integer
    Dim DY As Integer
    ''Track Variables
    Dim LeftPoint As PointF
    Dim RightPoint As PointF
    Dim TopPoint As PointF
    Dim BottomPoint As PointF

    ''' <summary>
    ''' Pans the plate view by the mouse movement since the previous event and pushes the new
    ''' offsets into the plate scroll bars.
    ''' </summary>
    Sub MovePlate(ByVal e As MouseEventArgs)
        ' Events outside PictureBox3 are ignored, tested in the parent form's frame (box position
        ' plus form position). A drag that leaves the box stops panning without moving the stored
        ' mouse position.
        If e.X > Forms.FormParent.PictureBox3.Left + Forms.FormParent.PictureBox3.Width + Forms.FormParent.Left Or e.X < Forms.FormParent.PictureBox3.Left + Forms.FormParent.Left Then Exit Sub
        If e.Y > Forms.FormParent.PictureBox3.Top + Forms.FormParent.PictureBox3.Height + Forms.FormParent.Top Or e.Y < Forms.FormParent.PictureBox3.Top + Forms.FormParent.Top Then Exit Sub

        Dim PC As New SinglePlateStruct
        ' PlateCoor is shared, so the delta adds onto offsets kept from earlier calls; PC only
        ' gives access to it. Example: previous Y 200, event Y 215, offset -40 becomes -25.
        PC.PlateCoor.VertScroll = PC.PlateCoor.VertScroll + e.Y - Form1.plateMouseY
        PC.PlateCoor.HorScroll = PC.PlateCoor.HorScroll + e.X - Form1.plateMouseX

        Try
            ' The scroll bar runs opposite to the offset, hence the negation. Setting Value
            ' outside Minimum to Maximum throws, and the catch clamps the stored offset to
            ' whichever limit it passed.
            CommonAtt.VScrollPlate.Value = -PC.PlateCoor.VertScroll
        Catch ex As Exception
            If PC.PlateCoor.VertScroll > CommonAtt.VScrollPlate.Maximum Then
                CommonAtt.VScrollPlate.Value = -CommonAtt.VScrollPlate.Maximum
                PC.PlateCoor.VertScroll = CommonAtt.VScrollPlate.Maximum
            End If
            If PC.PlateCoor.VertScroll < CommonAtt.VScrollPlate.Minimum Then
                CommonAtt.VScrollPlate.Value = -CommonAtt.VScrollPlate.Minimum
                PC.PlateCoor.VertScroll = CommonAtt.VScrollPlate.Minimum
            End If
        End Try
        Try
            ' Same clamping for the horizontal offset and scroll bar.
            CommonAtt.HScrollPlate.Value = -PC.PlateCoor.HorScroll
        Catch ex As Exception
            If PC.PlateCoor.HorScroll > CommonAtt.HScrollPlate.Maximum Then
                CommonAtt.HScrollPlate.Value = -CommonAtt.HScrollPlate.Maximum
                PC.PlateCoor.HorScroll = CommonAtt.HScrollPlate.Maximum
            End If
            If PC.PlateCoor.HorScroll < CommonAtt.HScrollPlate.Minimum Then
                CommonAtt.HScrollPlate.Value = -CommonAtt.HScrollPlate.Minimum
                PC.PlateCoor.HorScroll = CommonAtt.HScrollPlate.Minimum
            End If
        End Try

        Dim MP As New MovePlate
        ' Copies CheckBox6's state into ShowTankDatum on every pan step.
        CommonAtt.ShowTankDatum = Forms.FormParent.CheckBox6.Checked
        ' Storing the position last makes the next call measure its delta from this event.
        Form1.plateMouseX = e.X
        Form1.plateMouseY = e.Y
    End Sub
    ''' <summary>
    ''' Moves the cursor marker on the horizontal ruler without redrawing the ruler. The one-pixel
    ''' column at the previous marker is copied back from the cached HorScaleBMP, then a blue line
    ''' is drawn at MouseX. It only works after DrawHScale(Pic) has cached the ruler and set
    ''' HScaleIsDrawn. Drawing goes straight to the screen through CreateGraphics, so it is lost on
    ''' the next repaint of Pic.
    ''' </summary>
    Sub DrawHScale(Pic As PictureBox, MouseX As Integer)
        If CommonAttributes.HScaleIsDrawn = False Then Exit Sub
        Dim TempRect As Rectangle
        Dim g As Graphics = Pic.CreateGraphics
        Dim font1 As Font = New Font("Arial", 6, FontStyle.Regular)
        With TempRect
            ' Source and destination rectangles are the same, so exactly the old marker column is
            ' restored. Example: a marker left at 140 restores column 140 over the full height
            ' before the new line is drawn.
            .X = CommonAttributes.PrevHScalePos
            .Y = 0
            .Width = 1
            .Height = Pic.Height
        End With
        g.DrawImage(CommonAttributes.HorScaleBMP, TempRect, TempRect, GraphicsUnit.Pixel)
        g.DrawLine(Pens.Blue, MouseX, 0, MouseX, Pic.Height)
        CommonAttributes.PrevHScalePos = MouseX
        g.Dispose()
        font1.Dispose()
        Pic.Update()
    End Sub

    ''' <summary>
    ''' Chooses tick spacing in millimetres for the current unit system. Metric gives small ticks
    ''' every 100 mm and labelled ticks every 500 mm. Imperial gives one inch (25.4 mm) and one foot
    ''' (304.8 mm). Any other unit value falls back to the metric spacing. Labels are produced by
    ''' Measure_Display from these millimetre distances.
    ''' </summary>
    Sub Toggle_Units()
        With CommonAtt
            units = .UnitTxt
            Select Case .CurrentUnits
                Case Unit.Metric
                    smallStep = 100
                    largeStep = 500
                Case Unit.Imperial
                    smallStep = 25.4
                    largeStep = 304.8
                Case Else
                    smallStep = 100
                    largeStep = 500
            End Select

        End With

    End Sub
    ''' <summary>
    ''' Draws the full horizontal ruler into a bitmap, shows it on Pic and caches a copy in
    ''' HorScaleBMP for the cursor marker. Positions come from HorStart and HorEnd, which
    ''' DrawAnnular sets to the inner corners B and C, and from PlateViewScale, so this must follow
    ''' a DrawAnnular call.
    ''' </summary>
    Sub DrawHScale(Pic As PictureBox)
        Dim Annbmp As New Bitmap(Pic.Width, Pic.Height)
        Dim g As Graphics = Graphics.FromImage(Annbmp)
        Dim i As Integer = 0
        Dim font1 As Font = New Font("Arial", 6, FontStyle.Regular)

        g.Clear(Color.White)
        ' Cleared first so the cursor overlay stays disabled if neither reference case below
        ' matches.
        CommonAttributes.HScaleIsDrawn = False

        'Check that the annularplate has a reference
        Dim a As New AnnularStruct
        Dim annref As String
        ' The plate reference picks which end of the ruler is zero; a failed read falls back to
        ' reference 2.
        Try
            annref = SinglePlateStruct.PlateCoor.PlateRef
        Catch ex As Exception
            annref = 2
        End Try
        Try
            ' annref is a string compared with a number. A zero reference becomes 2, and a
            ' non-numeric one makes the comparison throw, so the catch sets both the local value
            ' and the shared PlateRef to 2.
            If annref = 0 Then annref = 2
        Catch ex As Exception
            annref = 2
            SinglePlateStruct.PlateCoor.PlateRef = "2"
        End Try

        Toggle_Units()
        ' Reference 2 puts zero at HorStart and counts rightward; reference 3 puts zero at HorEnd
        ' and counts leftward. Any other value leaves only the blank ruler and HScaleIsDrawn
        ' False.
        Select Case annref
            Case "2"
                g.DrawString("0" & units, font1, Brushes.Black, CommonAtt.HorStart, Pic.Height * 0.25)
                g.DrawLine(Pens.Black, Convert.ToSingle(CommonAtt.HorStart), 0, Convert.ToSingle(CommonAtt.HorStart), Pic.Height)

                Dim sxlimit As Integer
                ' Ruler length in millimetres is the pixel span divided by pixels per millimetre.
                ' Example: HorStart 100, HorEnd 600 and scale 0.1 give 5000 mm.
                sxlimit = (CommonAtt.HorEnd - CommonAtt.HorStart) / AnnularStruct.AnnPlate.PlateViewScale
                Dim sl As Integer
                ' The loop counter only limits how many ticks are drawn; each position comes from
                ' the tick count i. In the example with metric units, 51 small ticks fall at x =
                ' 100, 110, up to 600, each a quarter of the height long.
                For sl = 0 To sxlimit Step smallStep
                    x = Convert.ToSingle((smallStep * i * (AnnularStruct.AnnPlate.PlateViewScale)) + CommonAtt.HorStart)
                    g.DrawLine(Pens.Black, x, Convert.ToSingle((Pic.Height / 4) * 3), x, Convert.ToSingle(Pic.Height))
                    i = i + 1
                Next

                Dim j As Integer = 0
                Dim ll As Integer
                ' Large ticks reach half the height and carry labels. In the example, 11 ticks at
                ' x = 100, 150, up to 600 are labelled 0 to 5000 mm in Measure_Display's format.
                For ll = 0 To sxlimit Step largeStep
                    x = Convert.ToSingle((j * largeStep * (AnnularStruct.AnnPlate.PlateViewScale)) + CommonAtt.HorStart)
                    g.DrawLine(Pens.Black, x, Convert.ToSingle(Pic.Height / 2), x, Convert.ToSingle(Pic.Height))
                    g.DrawString(Forms.FormParent.Measure_Display(j * largeStep) & units, font1, Brushes.Black, x, Pic.Height * 0.25)
                    j = j + 1
                Next
                ' The clone outlives the Dispose of Annbmp at the end and is what the cursor
                ' overlay restores columns from.
                CommonAttributes.HorScaleBMP = Annbmp.Clone
                Pic.CreateGraphics.DrawImage(Annbmp, 0, 0)
                Pic.Update()
                CommonAttributes.HScaleIsDrawn = True
            Case "3"
                ' Mirror of case 2: the zero label and line sit at HorEnd and ticks are placed by
                ' subtracting from it, so with the example numbers small ticks fall at 600, 590,
                ' down to 100.
                g.DrawString("0" & units, font1, Brushes.Black, CommonAtt.HorEnd, Pic.Height * 0.25)
                g.DrawLine(Pens.Black, Convert.ToInt32(CommonAtt.HorEnd), 0, Convert.ToInt32(CommonAtt.HorEnd), Pic.Height)

                Dim sxlimit3 As Integer
                sxlimit3 = (CommonAtt.HorEnd - CommonAtt.HorStart) / AnnularStruct.AnnPlate.PlateViewScale
                Dim sl As Integer
                For sl = 0 To sxlimit3 Step smallStep
                    x = Convert.ToSingle(CommonAtt.HorEnd - (smallStep * (i) * (AnnularStruct.AnnPlate.PlateViewScale)))
                    g.DrawLine(Pens.Black, x, Convert.ToSingle((Pic.Height / 4) * 3), x, Convert.ToSingle(Pic.Height))
                    i = i + 1
                Next

                Dim j As Integer = 0
                Dim sl2 As Integer
                For sl2 = 0 To sxlimit3 Step largeStep
                    x = Convert.ToSingle(CommonAtt.HorEnd - (j * largeStep * AnnularStruct.AnnPlate.PlateViewScale))
                    g.DrawLine(Pens.Black, x, Convert.ToSingle(Pic.Height / 2), x, Convert.ToSingle(Pic.Height))
                    g.DrawString(Forms.FormParent.Measure_Display(j * largeStep) & units, font1, Brushes.Black, x, Pic.Height * 0.25)
                    j = j + 1
                Next

                CommonAttributes.HorScaleBMP = Annbmp.Clone
                Pic.CreateGraphics.DrawImage(Annbmp, 0, 0)
                Pic.Update()
                CommonAttributes.HScaleIsDrawn = True
        End Select
        g.Dispose()
        Annbmp.Dispose()
    End Sub

    ''' <summary>
    ''' Vertical counterpart of the horizontal cursor overlay: it restores the one-pixel row at
    ''' PrevVScalePos from VertScaleBMP, draws a blue horizontal line at MouseY and remembers that
    ''' row. It does nothing until DrawVScale(Pic) has set VScaleIsDrawn.
    ''' </summary>
    Sub DrawVScale(ByVal Pic As PictureBox, ByVal MouseY As Integer)
        If CommonAttributes.VScaleIsDrawn = False Then Exit Sub
        Dim TempRect As Rectangle
        Dim g As Graphics = Pic.CreateGraphics
        Dim font1 As Font = New Font("Arial", 6, FontStyle.Regular)
        With TempRect
            .X = 0
            .Y = CommonAttributes.PrevVScalePos
            .Width = Pic.Width
            .Height = 1
        End With
        g.DrawImage(CommonAttributes.VertScaleBMP, TempRect, TempRect, GraphicsUnit.Pixel)
        g.DrawLine(Pens.Blue, 0, MouseY, Pic.Width, MouseY)
        CommonAttributes.PrevVScalePos = MouseY
        g.Dispose()
        font1.Dispose()
        Pic.Update()
    End Sub

    ''' <summary>
    ''' Draws the vertical ruler with zero at VertStart, which is corner C's Y, and values rising up
    ''' the control toward VertEnd, the top of the outer circle's bounding square. Both are set by
    ''' DrawAnnular. The result is cached in VertScaleBMP, and VScaleIsDrawn is set on every
    ''' completed draw because there are no reference cases here.
    ''' </summary>
    Sub DrawVScale(Pic As PictureBox)
        Dim Annbmp As New Bitmap(Pic.Width, Pic.Height)
        Dim g As Graphics = Graphics.FromImage(Annbmp)
        Dim i As Integer = 0
        Toggle_Units()
        g.Clear(Color.White)
        Dim font1 As Font = New Font("Arial", 6, FontStyle.Regular)
        Dim a As New AnnularStruct
        ' Labels are raised by one font height so they sit above their tick lines.
        g.DrawString("0" & units, font1, Brushes.Black, 0, CommonAtt.VertStart - font1.Height)
        g.DrawLine(Pens.Black, 0, Convert.ToInt32(CommonAtt.VertStart), Pic.Width, Convert.ToInt32(CommonAtt.VertStart))

        Dim vlimit As Integer
        ' Height in millimetres between the zero line and VertEnd. Example: VertStart 500, VertEnd
        ' 100 and scale 0.1 give 4000 mm, so metric small ticks fall every 10 px upward from y 500
        ' across the right quarter of the width.
        vlimit = (CommonAtt.VertStart - CommonAtt.VertEnd) / AnnularStruct.AnnPlate.PlateViewScale
        Dim l As Integer
        For l = 0 To vlimit Step smallStep
            g.DrawLine(Pens.Black, Convert.ToSingle((Pic.Width / 4) * 3), Convert.ToSingle(CommonAtt.VertStart - (smallStep * i * AnnularStruct.AnnPlate.PlateViewScale)), Convert.ToSingle(Pic.Width), Convert.ToSingle(CommonAtt.VertStart - (smallStep * i * AnnularStruct.AnnPlate.PlateViewScale)))
            i = i + 1
        Next

        Dim j As Integer = 0
        Dim lll As Integer
        ' Labelled ticks span the right half of the width; in the example they sit at y 500, 450,
        ' up to 100, labelled 0 to 4000.
        For lll = 0 To vlimit Step largeStep
            g.DrawString(Forms.FormParent.Measure_Display(j * largeStep) & units, font1, Brushes.Black, 0, Convert.ToSingle(CommonAtt.VertStart - (j * largeStep * AnnularStruct.AnnPlate.PlateViewScale) - font1.Height))
            g.DrawLine(Pens.Black, Convert.ToSingle(Pic.Width / 2), Convert.ToSingle(CommonAtt.VertStart - (j * largeStep * AnnularStruct.AnnPlate.PlateViewScale)), Convert.ToSingle(Pic.Width), Convert.ToSingle(CommonAtt.VertStart - (j * largeStep * AnnularStruct.AnnPlate.PlateViewScale)))
            j = j + 1
        Next
        CommonAttributes.VertScaleBMP = Annbmp.Clone
        Pic.CreateGraphics.DrawImage(Annbmp, 0, 0)
        CommonAttributes.VScaleIsDrawn = True
        Pic.Update()
        g.Dispose()
        Annbmp.Dispose()
    End Sub
    ''' <summary>
    ''' Converts a mouse position to radius and angle using a centre placed from the control's width
    ''' only (width/2 across, width/3 plus the radius down) and without pan offsets. Radius is the
    ''' pixel distance from that centre divided by PlateViewScale. The angle comes from the
    ''' arctangent of the mouse offsets, corrected by the direction of the left outer corner or, for
    ''' negative results, shifted by 90 degrees and by half the plate's angular span.
    ''' </summary>
    Sub OLDGetRadiusAngleCoor(ByVal ctrl As Control, e As MouseEventArgs)
        Dim A As New AnnularStruct
        Dim TankRadius As Integer = CInt(TankData.Tank.Annular.InnerDiameter * AnnularStruct.AnnPlate.PlateViewScale) / 2
        Dim TankOriginX As Double = ctrl.Width / 2
        Dim TankOriginY As Double = ctrl.Width / 3 + TankRadius
        Dim DefectRadianAngle As Double = -((360 / TankData.Tank.Annular.NoOfPlates) / 2 * (Math.PI / 180))
        Dim TPX As Integer
        Dim TPY As Integer
        TPX = TankOriginX + TankRadius * Math.Sin(DefectRadianAngle)
        TPY = TankOriginY - TankRadius * Math.Cos(DefectRadianAngle)
        Dim px As Double = TankOriginX - TPX
        Dim py As Double = TankOriginY - TPY

        Dim angle As Double
        Dim r As Double
        Dim tankAngle As Double = Math.Atan(py / px) * (180 / Math.PI)

        Dim pxMove As Double = e.X - TankOriginX
        Dim pyMove As Double
        If py > TankOriginY Then
            pyMove = TankOriginY - e.Y
        Else
            pyMove = e.Y - TankOriginY
        End If

        r = Math.Atan(pyMove / pxMove) * (180 / Math.PI)
        If r < 0 Then
            r = 90 + r
            angle = 360 / TankData.Tank.Annular.NoOfPlates + (r - 360 / TankData.Tank.Annular.NoOfPlates / 2)
        Else
            angle = r - tankAngle
        End If
        CommonAtt.CurrRadius = Math.Sqrt((pyMove ^ 2) + (pxMove ^ 2)) / AnnularStruct.AnnPlate.PlateViewScale
        CommonAtt.CurrAngle = angle
    End Sub

    ''' <summary>
    ''' Converts a mouse position into radius (mm) and angle (degrees) from the tank centre. The
    ''' centre is placed as in the normal annular view, including its pan offsets.
    ''' </summary>
    Sub GetRadiusAngleCoor(ByVal ctrl As Control, e As MouseEventArgs)
        Dim A As New AnnularStruct
        Dim TankLength As Integer = TankData.Tank.Annular.InnerDiameter * AnnularStruct.AnnPlate.PlateViewScale
        Dim TankWidth As Integer = TankData.Tank.Annular.Width * AnnularStruct.AnnPlate.PlateViewScale
        Dim TankRadius As Integer = TankLength / 2
        ' Same centre as DrawAnnular uses outside edit mode. Across, it is half the width plus the
        ' pan offset. Down, it is a third of the height plus the scaled radius and pan offset,
        ' minus a third of the scaled plate width. Example: width 800, height 600, no pan, radius
        ' 1000 px and scaled width 100 px give a centre of about (400, 1167).
        Dim TankOriginX As Double = ctrl.Width / 2 + CommonAtt.AnnularViewX
        Dim TankOriginY As Double = ctrl.Height / 3 + TankRadius + CommonAtt.AnnularViewY - (TankData.Tank.Annular.Width * AnnularStruct.AnnPlate.PlateViewScale) / 3

        ' The offsets from the tank centre are kept in CommonAtt so other code can read the mouse
        ' position relative to the tank.
        CommonAtt.AnnMouseX = e.X - TankOriginX
        CommonAtt.AnnMouseY = e.Y - TankOriginY

        Dim r As Double

        ' The angle is measured from straight up, positive to the right. Example: offset (10, -10)
        ' gives atan(-1) = -45 degrees, negated to 45. The arctangent only spans -90 to 90, so
        ' points below the centre map into the same range as points above. A zero Y offset gives
        ' plus or minus 90 through floating-point division by zero.
        r = -(Math.Atan(CommonAtt.AnnMouseX / CommonAtt.AnnMouseY)) * (180 / Math.PI)

        Dim R1 As Integer
        ' Pixel distance converted to millimetres and rounded to a whole number. Example: 300 px
        ' at 0.1 px/mm gives 3000.
        R1 = Math.Sqrt(CommonAtt.AnnMouseX ^ 2 + CommonAtt.AnnMouseY ^ 2) / AnnularStruct.AnnPlate.PlateViewScale

        CommonAtt.CurrRadius = R1
        CommonAtt.CurrAngle = r
    End Sub


    ''' <summary>
    ''' Returns the straight-line length built from the horizontal gap between x1 and x2 and the
    ''' vertical gap between y2 and y3, each taken as a positive difference. Example: x1 0, x2 3, y2
    ''' 0, y3 4 gives 5.
    ''' </summary>
    Private Function workoutA(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double) As Double
        Dim a As Double
        Dim x As Double
        Dim y As Double
        If x1 > x2 Then
            x = x1 - x2
        Else
            x = x2 - x1
        End If

        If y2 > y3 Then
            y = y2 - y3
        Else
            y = y3 - y2
        End If
        a = Math.Sqrt(y ^ 2 + x ^ 2)
        workoutA = a
    End Function

    ''' <summary>
    ''' Sets PlateViewScale, the pixels per millimetre used by all drawing here, so the chord
    ''' between inner corners B and C spans the control width times Scale. Half that chord is (half
    ''' the InnerDiameter minus the annular width) times the sine of half the plate angle. Example:
    ''' InnerDiameter 20000, width 1000 and 20 plates give a half angle of 9 degrees and a half
    ''' chord of 9000 x 0.156, about 1408. An 800 px control with Scale 0.7 then gives 800 / 2816 x
    ''' 0.7, about 0.199.
    ''' </summary>
    Private Sub SetScale(ByVal ctrl As Control, ByVal PlateLength As Integer, ByVal Scale As Double)
        Dim [aS] As New AnnularStruct
        Dim Sc As Double
        Dim defangle As Double = (360 / TankData.Tank.Annular.NoOfPlates) / 2 * (Math.PI / 180)
        Dim TankRadius As Integer = CInt(TankData.Tank.Annular.InnerDiameter) / 2
        Dim TankWidth As Integer = CInt(TankData.Tank.Annular.Width)
        Dim Plate As Integer = ((TankRadius - TankWidth) * Math.Sin(defangle))
        Sc = ctrl.Width / (Plate * 2) * Scale
        ' If half the annular width exceeds the control height, the scale is taken from the height
        ' instead, as height / width x Scale.
        If TankWidth / 2 > ctrl.Height Then Sc = ctrl.Height / TankData.Tank.Annular.Width * Scale
        AnnularStruct.AnnPlate.PlateViewScale = Sc
    End Sub

    ''' <summary>
    ''' Sets the top Y of track TrackLoop in Plate, stacking tracks upward from PlateBottom, the
    ''' inner edge's Y. The first track sits one track width plus the annular's SideOffset above the
    ''' edge, unless the data gives it a preset Y1 distance. Each later track sits one track width
    ''' above the previous one, reduced by its Overlap when MachineUsed is not 0, then raised by
    ''' half the data width offset. Tracks must be placed in ascending order because each reads the
    ''' previous track's Rect.Y.
    ''' </summary>
    Private Sub OverlapAnnularPlateBottom(ByRef AnnularIndex As Integer, ByRef Plate As SinglePlateStruct.SinglePlate, ByRef TrackLoop As Integer, ByVal PlateTop As Integer, ByVal PlateBottom As Integer, ByVal ScaledTrackWidth As Double, ByVal scale As Double)
        If TrackLoop = 0 Then
            'Need to check for pre-set track Y position
            If TankData.Annular_tracks.Annular(AnnularIndex).Annular_track(TrackLoop).Y1 <> 0 Then
                ' Example: PlateBottom 500, scale 0.1 and Y1 450 mm give Y = 455.
                Plate.Track(TrackLoop).Rect.Y = PlateBottom - (TankData.Annular_tracks.Annular(AnnularIndex).Annular_track(TrackLoop).Y1 * scale)
            Else
                ' Example: PlateBottom 500, track width 50 px and SideOffset 100 mm at 0.1 give
                ' 500 - 50 - 10 = 440.
                Plate.Track(TrackLoop).Rect.Y = PlateBottom - ((1 + TrackLoop) * ScaledTrackWidth) - (TankData.Annular_tracks.Annular(AnnularIndex).SideOffset * scale)
            End If
        Else
            If CommonAtt.MachineUsed = 0 Then
                Plate.Track(TrackLoop).Rect.Y = Plate.Track(TrackLoop - 1).Rect.Y - ScaledTrackWidth
            Else
                ' Example continuing from 440: width 50 px and Overlap 100 mm at 0.1 give 440 - 50
                ' + 10 = 400, against 390 with machine 0.
                Plate.Track(TrackLoop).Rect.Y = Plate.Track(TrackLoop - 1).Rect.Y - ScaledTrackWidth + (TankData.Annular_tracks.Annular(AnnularIndex).Annular_track(TrackLoop).Overlap * scale)
            End If
            'Now allow for the data width and offset
            Plate.Track(TrackLoop).Rect.Y -= (((TankData.Annular_tracks.Annular(AnnularIndex).FloormapDataWidthOffset) / 2) * scale)

        End If
    End Sub

    ''' <summary>
    ''' Finds a view scale at which the plate's outer corners fit within Width pixels. It steps the
    ''' scale down from 1.00 in 0.05 steps and recomputes the corner geometry on each pass, as
    ''' DrawAnnular does. Setting outerRight to Width + 10 forces at least one pass. On return,
    ''' CommonAtt.AnnularScale, PlateViewScale, the corner fields and AnnDefectOrigin match the
    ''' returned scale. Example: a 1200 px span at 1.00 with Width 1000 shrinks roughly in
    ''' proportion, 1140 at 0.95 and so on, and the loop stops at 0.80 with about 960 px.
    ''' </summary>
    Function EstimateAnnularPrintScale(ByVal ctrl As Control, ByVal Width As Integer, ByVal AnnularNumber As Integer) As Double
        Dim AnnScale As Single = 1.05
        Dim A As New AnnularStruct
        AnnularStruct.AnnPlate.outerRight = Width + 10
        AnnularStruct.AnnPlate.outerLeft = 0
        Do While (Math.Abs(AnnularStruct.AnnPlate.outerRight - AnnularStruct.AnnPlate.outerLeft) > Width)
            AnnScale = AnnScale - 0.05
            CommonAtt.AnnularScale = AnnScale
            ' The 0.7 factor matches DrawAnnular, so the estimate holds for a later draw at the
            ' returned scale.
            SetScale(ctrl, ctrl.Width, CommonAtt.AnnularScale * 0.7)
            AnnularScaled = AnnularStruct.AnnPlate.PlateViewScale
            Dim ScaledAnnularWidth As Integer = TankData.Tank.Annular.Width * AnnularStruct.AnnPlate.PlateViewScale
            Dim ScaledWidth As Double = TankData.Tank.Annular.Width * AnnularStruct.AnnPlate.PlateViewScale 'Fix vertical position of inner diameter
            Dim defangle As Double = (360 / TankData.Tank.Annular.NoOfPlates) / 2 * (Math.PI / 180)
            Dim DefectRadianAngle As Double = -defangle
            Dim DefectRadianAngle2 As Double = defangle
            Dim ScaledLength As Integer = TankData.Tank.Annular.InnerDiameter * AnnularStruct.AnnPlate.PlateViewScale
            Dim TankRadius As Integer = ScaledLength / 2
            Dim TankRadius2 As Integer = TankRadius - (ScaledAnnularWidth)
            Dim TankOriginX As Double
            Dim TankOriginY As Double
            TankOriginX = ctrl.Width / 2 + CommonAtt.AnnularViewX
            TankOriginY = ctrl.Height / 3 + TankRadius + CommonAtt.AnnularViewY
            TankOriginY -= ScaledWidth / 3
            Dim AnnRecti As New Rectangle
            AnnRecti.X = TankOriginX - TankRadius
            AnnRecti.Y = TankOriginY - TankRadius
            AnnRecti.Width = ScaledLength
            AnnRecti.Height = ScaledLength
            Dim defectrecti As New Rectangle
            Dim AnnularShape As Integer = CommonAtt.Annular_type
            Select Case AnnularShape
                Case Is = 0

                Case Is = 1

                    defectrecti.X = -TankRadius + TankOriginX + ScaledWidth
                    defectrecti.Y = (-TankRadius + TankOriginY + ScaledWidth)
                    defectrecti.Width = (ScaledLength - (2 * ScaledWidth))
                    defectrecti.Height = (ScaledLength - (2 * ScaledWidth))
            End Select


            Try
                ' Same corner formulas as DrawAnnular; the loop test reads the outer corners A and
                ' D stored at the end of this block.
                AX = TankOriginX + (TankRadius * Math.Sin(DefectRadianAngle))
                AY = TankOriginY - (TankRadius * Math.Cos(DefectRadianAngle))
                BX = TankOriginX + (TankRadius2 * Math.Sin(DefectRadianAngle))
                BY = TankOriginY - (TankRadius2 * Math.Cos(DefectRadianAngle))
                CX = TankOriginX + (TankRadius2 * Math.Sin(DefectRadianAngle2))
                CY = TankOriginY - (TankRadius2 * Math.Cos(DefectRadianAngle2))
                DX = TankOriginX + (TankRadius * Math.Sin(DefectRadianAngle2))
                DY = TankOriginY - (TankRadius * Math.Cos(DefectRadianAngle2))
                CommonAtt.AnnDefectOrigin.X = BX
                Try
                    If AnnularNumber < TankData.Annular_tracks.Annular.Length Then
                        Select Case TankData.Annular_tracks.Annular(AnnularNumber).StartCorner
                            Case Is = 2
                                CommonAtt.AnnDefectOrigin.X = BX
                            Case Is = 3
                                CommonAtt.AnnDefectOrigin.X = CX
                        End Select
                    Else
                        CommonAtt.AnnDefectOrigin.X = BX
                    End If
                Catch ex As Exception

                End Try

                CommonAtt.AnnDefectOrigin.Y = BY
                AnnularStruct.AnnPlate.bottom = BY
                AnnularStruct.AnnPlate.top = AY
                AnnularStruct.AnnPlate.innerLeft = BX
                AnnularStruct.AnnPlate.outerLeft = AX
                AnnularStruct.AnnPlate.innerRight = CX
                AnnularStruct.AnnPlate.outerRight = DX

                ' A corner off the left of the control counts from 0, so only the visible part of
                ' the span is tested against Width.
                If AnnularStruct.AnnPlate.outerLeft < 0 Then AnnularStruct.AnnPlate.outerLeft = 0
            Catch ex As Exception
            End Try
        Loop

        Return AnnScale
    End Function
    ''' <summary>
    ''' Renders annular AnnularNumber at the given Scale and returns a new bitmap the size of ctrl.
    ''' When FillDataOnly is set it returns Nothing and only updates the scale, corner geometry and
    ''' track rectangles. AsEditData chooses the edit offsets instead of the annular view pan
    ''' offsets for placing the centre. Besides the picture, it leaves PlateViewScale, the corner
    ''' fields, AnnDefectOrigin, the AnnPlate bounds and the ruler extents in shared state for the
    ''' other methods.
    ''' </summary>
    Function DrawAnnular(ctrl As Control, ByVal Scale As Double, ByVal AnnularNumber As Integer, ByVal AsEditData As Boolean, ByVal FillDataOnly As Boolean) As Bitmap


        'Calculate the coords of the TopPoint Bottom,Right and Left points.
        Dim a As New AnnularStruct
        CommonAtt.AnnularScale = Scale
        ' The 0.7 factor leaves a margin, so at Scale 1 the inner chord spans 70 percent of the
        ' control width.
        SetScale(ctrl, ctrl.Width, CommonAtt.AnnularScale * 0.7)
        AnnularScaled = AnnularStruct.AnnPlate.PlateViewScale
        Dim ScaledAnnularWidth As Integer = TankData.Tank.Annular.Width * AnnularStruct.AnnPlate.PlateViewScale
        Dim ScaledWidth As Double = TankData.Tank.Annular.Width * AnnularStruct.AnnPlate.PlateViewScale 'Fix vertical position of inner diameter
        ' Half the angle one plate covers, in radians; with 20 plates it is 9 degrees.
        Dim defangle As Double = (360 / TankData.Tank.Annular.NoOfPlates) / 2 * (Math.PI / 180)
        Dim DefectRadianAngle As Double = -defangle
        Dim DefectRadianAngle2 As Double = defangle
        Dim ScaledLength As Integer = TankData.Tank.Annular.InnerDiameter * AnnularStruct.AnnPlate.PlateViewScale
        Dim TankRadius As Integer = ScaledLength / 2
        Dim TankRadius2 As Integer = TankRadius - (ScaledAnnularWidth)
        Dim TankOriginX As Double
        Dim TankOriginY As Double
        ' The centre lies below the plate. The top of the outer arc ends up at a third of the
        ' height plus the offset, raised by a third of the scaled plate width in the step that
        ' follows.
        If AsEditData = True Then
            TankOriginX = ctrl.Width / 2 + CommonAtt.EditOffsetX
            TankOriginY = ctrl.Height / 3 + TankRadius + CommonAtt.EditOffsety
        Else
            TankOriginX = ctrl.Width / 2 + CommonAtt.AnnularViewX
            TankOriginY = ctrl.Height / 3 + TankRadius + CommonAtt.AnnularViewY
        End If
        TankOriginY -= ScaledWidth / 3
        ' Bounding square of the outer circle, used for the outer arc and as VertEnd for the
        ' screen ruler.
        Dim AnnRecti As New Rectangle
        AnnRecti.X = TankOriginX - TankRadius
        AnnRecti.Y = TankOriginY - TankRadius
        AnnRecti.Width = ScaledLength
        AnnRecti.Height = ScaledLength
        Dim defectrecti As New Rectangle
        Dim AnnularShape As Integer = CommonAtt.Annular_type
        ' Type 1 plates have a curved inner edge, and defectrecti bounds the circle of radius
        ' TankRadius minus the scaled width. Type 0 leaves it empty and uses a straight inner
        ' edge.
        Select Case AnnularShape
            Case Is = 0

            Case Is = 1

                defectrecti.X = -TankRadius + TankOriginX + ScaledWidth
                defectrecti.Y = (-TankRadius + TankOriginY + ScaledWidth)
                defectrecti.Width = (ScaledLength - (2 * ScaledWidth))
                defectrecti.Height = (ScaledLength - (2 * ScaledWidth))
        End Select


        Try
            ' Angles are measured from straight up: x comes from the sine, and y from the cosine
            ' going up the screen. Example: centre (400, 1167), radius 1000, inner radius 900 and
            ' 9 degrees give A about (244, 179), B (259, 278), C (541, 278) and D (556, 179).
            AX = TankOriginX + (TankRadius * Math.Sin(DefectRadianAngle))
            AY = TankOriginY - (TankRadius * Math.Cos(DefectRadianAngle))
            BX = TankOriginX + (TankRadius2 * Math.Sin(DefectRadianAngle))
            BY = TankOriginY - (TankRadius2 * Math.Cos(DefectRadianAngle))
            CX = TankOriginX + (TankRadius2 * Math.Sin(DefectRadianAngle2))
            CY = TankOriginY - (TankRadius2 * Math.Cos(DefectRadianAngle2))
            DX = TankOriginX + (TankRadius * Math.Sin(DefectRadianAngle2))
            DY = TankOriginY - (TankRadius * Math.Cos(DefectRadianAngle2))
            ' The defect origin sits on the inner edge at the start corner: B for start corner 2
            ' and by default, C for start corner 3. Its Y is B's, which equals C's because the
            ' sector is symmetric about the vertical.
            CommonAtt.AnnDefectOrigin.X = BX
            Try
                If AnnularNumber < TankData.Annular_tracks.Annular.Length Then
                    Select Case TankData.Annular_tracks.Annular(AnnularNumber).StartCorner
                        Case Is = 2
                            CommonAtt.AnnDefectOrigin.X = BX
                        Case Is = 3
                            CommonAtt.AnnDefectOrigin.X = CX
                    End Select
                Else
                    CommonAtt.AnnDefectOrigin.X = BX
                End If
            Catch ex As Exception

            End Try

            CommonAtt.AnnDefectOrigin.Y = BY
            AnnularStruct.AnnPlate.bottom = BY
            AnnularStruct.AnnPlate.top = AY
            AnnularStruct.AnnPlate.innerLeft = BX
            AnnularStruct.AnnPlate.outerLeft = AX
            AnnularStruct.AnnPlate.innerRight = CX
            AnnularStruct.AnnPlate.outerRight = DX
        Catch ex As Exception
        End Try

        LeftPoint.X = BX
        LeftPoint.Y = BY
        RightPoint.X = CX
        RightPoint.Y = CY
        TopPoint.X = AX
        TopPoint.Y = AY
        BottomPoint.X = BX
        BottomPoint.Y = BY


        ' Tracks are filled before the FillDataOnly exit, so a data-only call still brings
        ' PlateCoor in line with this annular.
        If TankData.Annular_tracks.Annular.Length > 0 Then FillAnnularTrackCoordinates(LeftPoint, RightPoint, TopPoint, BottomPoint, AnnularNumber)
        If FillDataOnly = True Then Return Nothing

        ' The previous render is released here; callers only ever hold clones of it.
        If BMPAnnular IsNot Nothing Then BMPAnnular.Dispose()
        BMPAnnular = New Bitmap(ctrl.Width, ctrl.Height)
        Dim g As Graphics = Graphics.FromImage(BMPAnnular)
        g.Clear(Color.White)

        Dim gpa As New Drawing2D.GraphicsPath
        ' The reference marker is drawn first, so the plate fill that follows paints over the part
        ' of it inside the plate.
        DrawPlateRef(g)
        gpa.StartFigure()

        gpa.AddLine(BX, BY, AX, AY)
        ' GDI+ measures arc angles clockwise from the positive x axis, so subtracting 90 turns the
        ' up-based plate angle into that system. With 20 plates the arc starts at -99 degrees and
        ' sweeps 18, running from A to D across the top.
        gpa.AddArc(AnnRecti, Convert.ToSingle(DefectRadianAngle * (180 / Math.PI) - 90), Convert.ToSingle(360 / TankData.Tank.Annular.NoOfPlates))
        gpa.AddLine(DX, DY, CX, CY)
        Select Case CommonAtt.Annular_type
            Case Is = 0
                gpa.AddLine(BX, BY, CX, CY)
            Case Is = 1
                ' The inner arc runs backward, from C's angle (-81 with 20 plates) sweeping -18 to
                ' B, so the path stays one continuous outline.
                gpa.AddArc(defectrecti, Convert.ToSingle(DefectRadianAngle * (180 / Math.PI) - 90 + (360 / TankData.Tank.Annular.NoOfPlates)), Convert.ToSingle(-(360 / TankData.Tank.Annular.NoOfPlates)))
        End Select


        gpa.CloseFigure()
        g.FillPath(NB, gpa)

        g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
        g.DrawPath(P, gpa)

        Try
            ' Ruler errors are swallowed so a failed scale does not stop the plate from drawing.
            PrintVScaleAnnular(ctrl, g, TopPoint, BottomPoint)
        Catch ex As Exception

        End Try


        Try
            PrintHScaleAnnular(ctrl, g, LeftPoint, RightPoint, AnnularNumber)
        Catch ex As Exception

        End Try


        ' Layer order decides what stays visible. Tracks and their defects go down first, then
        ' polygons, picture references, patches, UT prove-ups, defect locations and polygon
        ' points, each painted over the previous ones.
        DrawAnnularTracks(g, True, LeftPoint, RightPoint, TopPoint, BottomPoint, AnnularNumber)

        DrawPolygon(g)

        'references
        Try
            If CommonAtt.Show_Picture_references = True Then
                Dim drpl As New DrawPlate
                Dim io As Rectangle
                drpl.Draw_real_representations(0, 0, AnnularStruct.AnnPlate.PlateViewScale, g, "", io, CommonAtt.annular_ring_number, CommonAtt.AnnularIndex, True)
            End If
        Catch ex As Exception

        End Try


        If CommonAtt.ShowPatches = True Then
            Dim pt As New Patch
            Try
                pt.DrawPatches_Annular(g, CommonAtt.AnnularIndex, AnnularStruct.AnnPlate.PlateViewScale, False, True, False, New Drawing2D.Matrix)
            Catch ex As Exception

            End Try

        End If

        If CommonAtt.DrawUTProveUps = True Then
            Dim upi As New UTProveUP
            upi.DrawUTProveUP_Annular(g, CommonAtt.AnnularIndex, AnnularStruct.AnnPlate.PlateViewScale, False, True, False, New Drawing2D.Matrix)
        End If

        Dim defis As New DefectRectangles
        defis.DrawDefectLocations_Annular(g, CommonAtt.AnnularIndex, AnnularStruct.AnnPlate.PlateViewScale, False, True, False, New Drawing2D.Matrix, Forms.FormParent.CurrentDefectID, True)

        Forms.FormParent.DrawPolyPoints(g)

        ' Saved for DrawHScale and DrawVScale. The horizontal span runs from B to C, and the
        ' vertical one from C's Y up to the top of the outer circle's bounding square.
        CommonAtt.HorStart = BX
        CommonAtt.HorEnd = CX
        CommonAtt.VertStart = CY
        CommonAtt.VertEnd = AnnRecti.Y

        g.Dispose()
        gpa.Dispose()
        ' The clone belongs to the caller; BMPAnnular is kept so the next call can dispose it.
        Return BMPAnnular.Clone

    End Function
    ''' <summary>
    ''' Converts the annular's track data (lengths, Nots ranges and defect distances in millimetres)
    ''' into pixel rectangles in the shared SinglePlateStruct.PlateCoor, placed on the plate drawn
    ''' by DrawAnnular. Start corner 2 measures along the inner edge rightward from LeftPoint; start
    ''' corner 3 measures leftward from RightPoint. Tracks stack upward from the inner edge through
    ''' OverlapAnnularPlateBottom. Any exception ends the fill silently, and tracks after the
    ''' failing one keep the zeroed rectangles from the ReDim.
    ''' </summary>
    Private Sub FillAnnularTrackCoordinates(LeftPoint As PointF, RightPoint As PointF, TopPoint As PointF, BottomPoint As PointF, ByVal AnnularNumber As Integer)
        'Lets fill the Nots with data
        Dim TrackCount As Integer
        Dim NumOfNotsInTheTrack As Integer
        Dim Nots_to_Ends As Integer
        Dim Nots_Starts As Integer
        Dim Nots_len As Integer
        Dim NumDefectsInTheTrack As Integer
        Dim T, AnnularTrackLoop, NotsLoop, DefectsLoop As Integer
        Dim DefLength, DefWidth As Double


        ' Nothing is filled when the track data holds no annulars. The rectangles from the
        ' previous fill then stay in place.
        If TankData.Annular_tracks.Annular.Length > 0 Then
            'Fill Plate Track Data

            Try

                Dim sf As Integer
                Dim Pc As New SinglePlateStruct
                ' Default track width of 250 mm, used when the annular gives no FloormapDataWidth.
                sf = 250
                Dim DG As New DrawPlate
                DG.SetupTrackAndDefects(AnnularNumber, sf, DefLength, DefWidth, SinglePlateStruct.PlateCoor.DefectLength, SinglePlateStruct.PlateCoor.DefectWidth, AnnularScaled)

                Dim tLen As Double
                ' AnnularScaled holds PlateViewScale here because DrawAnnular sets it just before
                ' calling this.
                Dim PlatesTrackWidth As Double = (sf) * AnnularScaled
                Dim StartCorner As String
                Try
                    If TankData.Annular_tracks.Annular(AnnularNumber).FloormapDataWidth = 0 Then
                    Else
                        PlatesTrackWidth = ((TankData.Annular_tracks.Annular(AnnularNumber).FloormapDataWidth) * AnnularScaled)
                    End If
                Catch
                End Try
                Try
                    ' An annular beyond the track data, or a failure reading it, leaves a single
                    ' empty track, sets the plate reference to 2 and stops.
                    If AnnularNumber >= TankData.Annular_tracks.Annular.Length Then
                        StartCorner = 2
                        SinglePlateStruct.PlateCoor.PlateRef = 2
                        ReDim SinglePlateStruct.PlateCoor.Track(NumOfNotsInTheTrack)
                        NumOfNotsInTheTrack = 0
                        Exit Sub
                    Else
                        StartCorner = TankData.Annular_tracks.Annular(AnnularNumber).StartCorner
                        ' The start corner also becomes the plate reference that DrawHScale reads.
                        SinglePlateStruct.PlateCoor.PlateRef = StartCorner
                    End If
                Catch ex As Exception
                    StartCorner = 2
                    SinglePlateStruct.PlateCoor.PlateRef = 2
                    ReDim SinglePlateStruct.PlateCoor.Track(NumOfNotsInTheTrack)
                    NumOfNotsInTheTrack = 0
                    Exit Sub
                End Try
                If TankData.Annular_tracks.Annular(AnnularNumber).Annular_track Is Nothing Then
                    ReDim SinglePlateStruct.PlateCoor.Track(NumOfNotsInTheTrack)
                    NumOfNotsInTheTrack = 0
                    Exit Sub
                End If
                Dim TrackOffset As Integer
                Try
                    NumOfNotsInTheTrack = (TankData.Annular_tracks.Annular(AnnularNumber).Annular_track.Length) - 1
                Catch ex As Exception
                    ReDim SinglePlateStruct.PlateCoor.Track(NumOfNotsInTheTrack)
                    NumOfNotsInTheTrack = 0
                    Exit Sub
                End Try
                ' ReDim without Preserve discards every rectangle left from the previous fill.
                ReDim SinglePlateStruct.PlateCoor.Track(NumOfNotsInTheTrack)
                NumOfNotsInTheTrack = TankData.Annular_tracks.Annular(AnnularNumber).Annular_track.Length - 1
                StartCorner.ToUpper()
                For TrackCount = 0 To NumOfNotsInTheTrack
                    Try
                        ' The first NotsArr entry is not drawn as a Nots rectangle; its
                        ' Start-to-Ends length trims the track at its start end. A track with no
                        ' Nots data gets no trim.
                        Nots_to_Ends = TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).NotsArr(0).Ends
                        Nots_Starts = TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).NotsArr(0).Start
                        Nots_len = Nots_to_Ends - Nots_Starts
                    Catch
                        Nots_to_Ends = 0
                        Nots_Starts = 0
                        Nots_len = 0
                    End Try


                    ' Example: a first entry from 0 to 200 mm at 0.1 px/mm gives a 20 px trim.
                    tLen = (Nots_len) * AnnularScaled

                    Select Case StartCorner
                        Case Is = 3
                            ' Start corner 3: the width is the track length less the trim, and X
                            ' puts the right edge tLen to the left of RightPoint. Example:
                            ' RightPoint.X 600, length 5000 mm and trim 20 px give width 480, X
                            ' 100 and a right edge at 580.
                            SinglePlateStruct.PlateCoor.Track(TrackCount).Rect.Width = ((TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).Length) * AnnularScaled) - tLen
                            SinglePlateStruct.PlateCoor.Track(TrackCount).Rect.Height = PlatesTrackWidth

                            TrackOffset = ((CInt(SinglePlateStruct.PlateCoor.PlateDimens.Height) - ((1 + TrackCount) * PlatesTrackWidth)))

                            ' Placement is measured up from LeftPoint.Y, the inner edge, which C
                            ' shares.
                            OverlapAnnularPlateBottom(AnnularNumber, SinglePlateStruct.PlateCoor, TrackCount, TrackOffset, LeftPoint.Y, PlatesTrackWidth, AnnularScaled)
                            SinglePlateStruct.PlateCoor.Track(TrackCount).Rect.X = ((RightPoint.X) - SinglePlateStruct.PlateCoor.Track(TrackCount).Rect.Width - tLen)

                            If TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).NotsArr Is Nothing Then ReDim TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).NotsArr(0)
                            NumOfNotsInTheTrack = (TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).NotsArr.Length - 1)
                            ReDim SinglePlateStruct.PlateCoor.Track(TrackCount).Nots(NumOfNotsInTheTrack)
                            ' Nots entries from index 1 are placed leftward from RightPoint by
                            ' their Ends value. Example: RightPoint.X 600 and a Nots from 1000 to
                            ' 1500 mm at 0.1 give X 450 and width 50.
                            For NotsLoop = 1 To NumOfNotsInTheTrack
                                Nots_to_Ends = TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).NotsArr(NotsLoop).Ends
                                Nots_Starts = TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).NotsArr(NotsLoop).Start
                                Nots_len = (Nots_to_Ends - Nots_Starts)
                                SinglePlateStruct.PlateCoor.Track(TrackCount).Nots(NotsLoop).Rect.Width = (Nots_len * AnnularScaled)
                                SinglePlateStruct.PlateCoor.Track(TrackCount).Nots(NotsLoop).Rect.Height = PlatesTrackWidth
                                SinglePlateStruct.PlateCoor.Track(TrackCount).Nots(NotsLoop).Rect.X = ((RightPoint.X) - (((Nots_to_Ends) * AnnularScaled)))
                                SinglePlateStruct.PlateCoor.Track(TrackCount).Nots(NotsLoop).Rect.Y = SinglePlateStruct.PlateCoor.Track(TrackCount).Rect.Y
                            Next NotsLoop
                            NumDefectsInTheTrack = TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).DefectArr.Length - 1
                            ReDim SinglePlateStruct.PlateCoor.Track(TrackCount).Defects(NumDefectsInTheTrack)
                            For DefectsLoop = 0 To NumDefectsInTheTrack
                                SinglePlateStruct.PlateCoor.Track(TrackCount).Defects(DefectsLoop).Loss = TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).DefectArr(DefectsLoop).Loss
                                SinglePlateStruct.PlateCoor.Track(TrackCount).Defects(DefectsLoop).Channel = TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).DefectArr(DefectsLoop).Channel
                                ' Defects are placed leftward from RightPoint by their distance
                                ' plus DefectWidthinMM. Example: RightPoint.X 600, distance 1000
                                ' mm and DefectWidthinMM 50 at 0.1 give X 495.
                                SinglePlateStruct.PlateCoor.Track(TrackCount).Defects(DefectsLoop).Rect.X = RightPoint.X - ((TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).DefectArr(DefectsLoop).Distance + CommonAtt.DefectWidthinMM) * AnnularScaled)
                                ' Channels count up from the track's bottom edge: channel 0 ends
                                ' at the bottom, and each higher channel sits one defect width
                                ' further up.
                                SinglePlateStruct.PlateCoor.Track(TrackCount).Defects(DefectsLoop).Rect.Y = SinglePlateStruct.PlateCoor.Track(TrackCount).Rect.Y + SinglePlateStruct.PlateCoor.Track(TrackCount).Rect.Height - (SinglePlateStruct.PlateCoor.DefectWidth * (SinglePlateStruct.PlateCoor.Track(TrackCount).Defects(DefectsLoop).Channel + 1))
                                SinglePlateStruct.PlateCoor.Track(TrackCount).Defects(DefectsLoop).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(TrackCount).Defects(DefectsLoop).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                                'Allow for Data Width Offset
                                SinglePlateStruct.PlateCoor.Track(TrackCount).Defects(DefectsLoop).Rect.Y += (((TankData.Annular_tracks.Annular(AnnularNumber).FloormapDataWidthOffset) / 2) * AnnularScaled)
                            Next DefectsLoop
                        Case Is = 2
                            TrackOffset = ((CInt(SinglePlateStruct.PlateCoor.PlateDimens.Height) - ((1 + TrackCount) * PlatesTrackWidth)))

                            OverlapAnnularPlateBottom(AnnularNumber, SinglePlateStruct.PlateCoor, TrackCount, TrackOffset, LeftPoint.Y, PlatesTrackWidth, AnnularScaled)
                            ' Start corner 2: the track starts tLen to the right of LeftPoint.
                            ' Example: LeftPoint.X 100, length 5000 mm and trim 20 px give X 120
                            ' and width 480, ending at 600.
                            SinglePlateStruct.PlateCoor.Track(TrackCount).Rect.X = LeftPoint.X + tLen
                            SinglePlateStruct.PlateCoor.Track(TrackCount).Rect.Width = (TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).Length) * AnnularScaled - tLen
                            SinglePlateStruct.PlateCoor.Track(TrackCount).Rect.Height = PlatesTrackWidth

                            'Now lets se if there are any Nots in this track

                            If TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).NotsArr Is Nothing Then
                                ' A track without Nots data gets one empty Nots slot, and a
                                ' one-entry NotsArr is created in the tank data so later code
                                ' reading it finds an array.
                                ReDim SinglePlateStruct.PlateCoor.Track(TrackCount).Nots(0)
                                ReDim TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).NotsArr(0)
                            Else
                                NumOfNotsInTheTrack = TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).NotsArr.Length - 1
                                ReDim SinglePlateStruct.PlateCoor.Track(TrackCount).Nots(NumOfNotsInTheTrack)
                                For NotsLoop = 1 To NumOfNotsInTheTrack
                                    Nots_to_Ends = TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).NotsArr(NotsLoop).Ends
                                    Nots_Starts = TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).NotsArr(NotsLoop).Start
                                    Nots_len = (Nots_to_Ends - Nots_Starts)
                                    SinglePlateStruct.PlateCoor.Track(TrackCount).Nots(NotsLoop).Rect.Width = (Nots_len * AnnularScaled)
                                    SinglePlateStruct.PlateCoor.Track(TrackCount).Nots(NotsLoop).Rect.Height = PlatesTrackWidth
                                    ' Subtracting the trim cancels it from the track's X, so Nots
                                    ' positions are measured from LeftPoint. Example: LeftPoint.X
                                    ' 100 and a Nots starting at 1000 mm at 0.1 give X 200
                                    ' whatever the trim.
                                    SinglePlateStruct.PlateCoor.Track(TrackCount).Nots(NotsLoop).Rect.X = SinglePlateStruct.PlateCoor.Track(TrackCount).Rect.X + ((Nots_Starts) * AnnularScaled) - tLen
                                    SinglePlateStruct.PlateCoor.Track(TrackCount).Nots(NotsLoop).Rect.Y = SinglePlateStruct.PlateCoor.Track(TrackCount).Rect.Y
                                Next NotsLoop
                            End If

                            ' Missing defect data becomes a one-entry array with default values,
                            ' so the track still gets one defect rectangle.
                            If TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).DefectArr Is Nothing Then ReDim TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).DefectArr(0)
                            NumDefectsInTheTrack = TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).DefectArr.Length - 1
                            ReDim SinglePlateStruct.PlateCoor.Track(TrackCount).Defects(NumDefectsInTheTrack)
                            For DefectsLoop = 0 To NumDefectsInTheTrack
                                SinglePlateStruct.PlateCoor.Track(TrackCount).Defects(DefectsLoop).Loss = TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).DefectArr(DefectsLoop).Loss
                                SinglePlateStruct.PlateCoor.Track(TrackCount).Defects(DefectsLoop).Channel = TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).DefectArr(DefectsLoop).Channel
                                ' Defect X is measured from LeftPoint the same way, with the trim
                                ' cancelled.
                                SinglePlateStruct.PlateCoor.Track(TrackCount).Defects(DefectsLoop).Rect.X = SinglePlateStruct.PlateCoor.Track(TrackCount).Rect.X + (TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).DefectArr(DefectsLoop).Distance * AnnularScaled) - tLen
                                ' Here channels count down from the track's top edge, one defect
                                ' width each, less one pixel. Example: top 400, DefectWidth 5 and
                                ' channel 2 give Y 409.
                                SinglePlateStruct.PlateCoor.Track(TrackCount).Defects(DefectsLoop).Rect.Y = SinglePlateStruct.PlateCoor.Track(TrackCount).Rect.Y + ((SinglePlateStruct.PlateCoor.DefectWidth * SinglePlateStruct.PlateCoor.Track(TrackCount).Defects(DefectsLoop).Channel) - 1)
                                SinglePlateStruct.PlateCoor.Track(TrackCount).Defects(DefectsLoop).Rect.Width = SinglePlateStruct.PlateCoor.DefectLength
                                SinglePlateStruct.PlateCoor.Track(TrackCount).Defects(DefectsLoop).Rect.Height = SinglePlateStruct.PlateCoor.DefectWidth
                                'Allow for Data Width Offset
                                SinglePlateStruct.PlateCoor.Track(TrackCount).Defects(DefectsLoop).Rect.Y -= (((TankData.Annular_tracks.Annular(AnnularNumber).FloormapDataWidthOffset) / 2) * AnnularScaled)
                            Next DefectsLoop

                    End Select
                Next TrackCount
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Draws tracks, Nots and defects from PlateCoor, colouring each defect inside the track loop
    ''' by loss band. The bands are 10 percent wide from 20 to 90; everything below 20 shares one
    ''' colour, and 90 and above share another.
    ''' </summary>
    Private Sub DrawAnnularTracks_OLD(g As Graphics, LeftPoint As PointF, RightPoint As PointF, TopPoint As PointF, BottomPoint As PointF, ByVal AnnularNumber As Integer)
        'Lets fill the Nots with data
        Dim TrackCount As Integer
        Dim NumOfNotsInTheTrack As Integer
        Dim NumDefectsInTheTrack As Integer
        Dim T, AnnularTrackLoop, NotsLoop, DefectsLoop As Integer


        'Fill Plate Track Data
        Try
            Dim psp As New SinglePlateStruct
            Dim StartCorner As String = TankData.Annular_tracks.Annular(AnnularNumber).StartCorner
            Dim fillColour As Color
            Dim drawCol As New ColourClass
            Dim fillbrush As New SolidBrush(Color.Black)
            For TrackCount = 0 To (TankData.Annular_tracks.Annular(AnnularNumber).Annular_track.Length - 1)
                Try
                    If CommonAtt.HidePlateTracks = False Then
                        If CommonAtt.Trackfill = True Then
                            g.FillRectangle(TB, SinglePlateStruct.PlateCoor.Track(TrackCount).Rect)
                        Else
                            g.FillRectangle(TBT, SinglePlateStruct.PlateCoor.Track(TrackCount).Rect)
                        End If

                        g.DrawRectangle(Pens.Black, SinglePlateStruct.PlateCoor.Track(TrackCount).Rect.X, SinglePlateStruct.PlateCoor.Track(TrackCount).Rect.Y, SinglePlateStruct.PlateCoor.Track(TrackCount).Rect.Width, SinglePlateStruct.PlateCoor.Track(TrackCount).Rect.Height)
                        NumOfNotsInTheTrack = TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).NotsArr.Length
                        Try
                            For NotsLoop = 1 To NumOfNotsInTheTrack
                                If CommonAtt.Trackfill = True Then  'the nots bg colour is the track bg colour
                                    g.FillRectangle(NotBorderBrush, SinglePlateStruct.PlateCoor.Track(TrackCount).Nots(NotsLoop).Rect)
                                End If
                                g.DrawRectangle(NotBorderPen, SinglePlateStruct.PlateCoor.Track(TrackCount).Nots(NotsLoop).Rect.X, SinglePlateStruct.PlateCoor.Track(TrackCount).Nots(NotsLoop).Rect.Y, SinglePlateStruct.PlateCoor.Track(TrackCount).Nots(NotsLoop).Rect.Width, SinglePlateStruct.PlateCoor.Track(TrackCount).Nots(NotsLoop).Rect.Height)
                            Next NotsLoop
                        Catch ex As Exception

                        End Try
                    End If
                    ''draw the defects of this track.
                    For DefectsLoop = 0 To TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).DefectArr.Length - 1
                        Try
                            T = SinglePlateStruct.PlateCoor.Track(TrackCount).Defects(DefectsLoop).Loss
                            Select Case T
                                Case Is < 20
                                    fillColour = ColourClass.Colour.Less20
                                Case Is < 30
                                    fillColour = ColourClass.Colour.Less30
                                Case Is < 40
                                    fillColour = ColourClass.Colour.Less40
                                Case Is < 50
                                    fillColour = ColourClass.Colour.Less50
                                Case Is < 60
                                    fillColour = ColourClass.Colour.Less60
                                Case Is < 70
                                    fillColour = ColourClass.Colour.Less70
                                Case Is < 80
                                    fillColour = ColourClass.Colour.Less80
                                Case Is < 90
                                    fillColour = ColourClass.Colour.Less90
                                Case Is >= 90
                                    fillColour = ColourClass.Colour.Less100
                            End Select
                        Catch
                            fillColour = Color.Black
                        End Try
                        If CommonAtt.MinLossThreshold <= T And (CommonAtt.MaxLossThreshold >= T Or CommonAtt.MaxLossThreshold = 100) Then
                            fillbrush.Color = fillColour
                            g.FillRectangle(fillbrush, SinglePlateStruct.PlateCoor.Track(TrackCount).Defects(DefectsLoop).Rect)
                            fillColour = Color.Black
                            T = 0
                        End If
                    Next DefectsLoop
                Catch ex As Exception

                End Try
            Next TrackCount

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Paints the track and Nots rectangles prepared by FillAnnularTrackCoordinates, then draws the
    ''' defects once every track is down. It exits when the annular is beyond the track data or has
    ''' no tracks. HidePlateTracks suppresses the tracks and Nots but not the defects.
    ''' </summary>
    Private Sub DrawAnnularTracks(g As Graphics, ByVal DrawTracks As Boolean, LeftPoint As PointF, RightPoint As PointF, TopPoint As PointF, BottomPoint As PointF, ByVal AnnularNumber As Integer)
        'Lets fill the Nots with data
        Dim TrackCount As Integer
        Dim NumOfNotsInTheTrack As Integer
        Dim NumDefectsInTheTrack As Integer
        Dim T, AnnularTrackLoop, NotsLoop, DefectsLoop As Integer


        'Fill Plate Track Data
        Try
            If AnnularNumber >= TankData.Annular_tracks.Annular.Length Then Exit Sub
            If TankData.Annular_tracks.Annular(AnnularNumber).Annular_track Is Nothing Then Exit Sub

            Dim psp As New SinglePlateStruct
            Dim StartCorner As String = TankData.Annular_tracks.Annular(AnnularNumber).StartCorner
            Dim fillbrush As New SolidBrush(Color.Black)
            For TrackCount = 0 To (TankData.Annular_tracks.Annular(AnnularNumber).Annular_track.Length - 1)
                Try
                    If CommonAtt.HidePlateTracks = False Then
                        ' Trackfill picks the solid track brush; otherwise the brush built from
                        ' the transparent track colour lets the plate show through.
                        If CommonAtt.Trackfill = True Then
                            g.FillRectangle(TB, SinglePlateStruct.PlateCoor.Track(TrackCount).Rect)
                        Else
                            g.FillRectangle(TBT, SinglePlateStruct.PlateCoor.Track(TrackCount).Rect)
                        End If

                        g.DrawRectangle(Pens.Black, SinglePlateStruct.PlateCoor.Track(TrackCount).Rect.X, SinglePlateStruct.PlateCoor.Track(TrackCount).Rect.Y, SinglePlateStruct.PlateCoor.Track(TrackCount).Rect.Width, SinglePlateStruct.PlateCoor.Track(TrackCount).Rect.Height)
                        NumOfNotsInTheTrack = TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackCount).NotsArr.Length
                        Try
                            ' Index 0 holds the start trim, so Nots drawing begins at 1. A failure
                            ' inside this loop ends only this track's Nots.
                            For NotsLoop = 1 To NumOfNotsInTheTrack
                                If CommonAtt.Trackfill = True Then  'the nots bg colour is the track bg colour
                                    g.FillRectangle(NotBorderBrush, SinglePlateStruct.PlateCoor.Track(TrackCount).Nots(NotsLoop).Rect)
                                End If
                                g.DrawRectangle(NotBorderPen, SinglePlateStruct.PlateCoor.Track(TrackCount).Nots(NotsLoop).Rect.X, SinglePlateStruct.PlateCoor.Track(TrackCount).Nots(NotsLoop).Rect.Y, SinglePlateStruct.PlateCoor.Track(TrackCount).Nots(NotsLoop).Rect.Width, SinglePlateStruct.PlateCoor.Track(TrackCount).Nots(NotsLoop).Rect.Height)
                            Next NotsLoop
                        Catch ex As Exception

                        End Try
                    End If
                Catch
                End Try
            Next TrackCount

            ''draw the defects of this track.
            ''It is important at this point of the drawing procedure to draw the defects after the tracks have
            ''been drawn so they are not draw over by eacg track.
            DrawDefects(AnnularNumber, g, ColourClass.DefectDrawingColour.Colour)

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Gathers every defect with loss above zero across the annular's tracks into one array and
    ''' sorts it. Each entry that passes the surface filter and the loss thresholds is filled in a
    ''' colour from GetSurfaceIdentityColour. Loss and surface share come from the tank data, while
    ''' the rectangle, channel and ID come from PlateCoor, so FillAnnularTrackCoordinates must have
    ''' run for the same annular. Entries later in the sorted order paint over earlier ones.
    ''' </summary>
    Sub DrawDefects(ByVal AnnularNumber As Integer, g As Graphics, ByVal Colours As ColourClass.DefectDrawingColour)
        Dim DefectsLoop As Integer
        Dim r As RectangleF
        Dim TrackNum As Integer
        Dim TracksIndex As Integer
        Dim DefectsIndex As Integer
        Dim DefectMaxLossIndex As Integer
        Dim DefectsinPlate As Integer
        Dim drawCol As New ColourClass
        Dim fillbrush As New SolidBrush(Color.Black)
        Dim AllDefectsInThePlate() As DrawStruct.Defects
        If TankData.Annular_tracks.Annular(AnnularNumber).Annular_track Is Nothing = False Then
            TracksIndex = TankData.Annular_tracks.Annular(AnnularNumber).Annular_track.Length - 1
            Try
                For TrackNum = 0 To TracksIndex
                    For DefectsLoop = 0 To TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackNum).DefectArr.Length - 1
                        ' The first pass only counts, to size the array.
                        If TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackNum).DefectArr(DefectsLoop).Loss > 0 Then DefectsinPlate += 1
                    Next
                Next
            Catch ex As Exception

            End Try

        End If
        ' ReDim takes the upper bound, so the array has one slot more than the count. That spare
        ' slot, and any slot left by a failed copy, keep Loss 0 and are skipped when drawing.
        ReDim AllDefectsInThePlate(DefectsinPlate)
        Dim counter As Integer = 0
        If TankData.Annular_tracks.Annular(AnnularNumber).Annular_track Is Nothing = False Then
            Try
                For TrackNum = 0 To TracksIndex
                    For DefectsLoop = 0 To TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackNum).DefectArr.Length - 1
                        Try
                            If TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackNum).DefectArr(DefectsLoop).Loss > 0 Then
                                AllDefectsInThePlate(counter).Loss = TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackNum).DefectArr(DefectsLoop).Loss
                                ' A missing PlateCoor entry throws here, and that defect is
                                ' skipped without advancing counter.
                                AllDefectsInThePlate(counter).Channel = SinglePlateStruct.PlateCoor.Track(TrackNum).Defects(DefectsLoop).Channel
                                AllDefectsInThePlate(counter).DefectID = SinglePlateStruct.PlateCoor.Track(TrackNum).Defects(DefectsLoop).DefectID
                                AllDefectsInThePlate(counter).Rect = SinglePlateStruct.PlateCoor.Track(TrackNum).Defects(DefectsLoop).Rect
                                AllDefectsInThePlate(counter).PercentageTopSurface = CByte(TankData.Annular_tracks.Annular(AnnularNumber).Annular_track(TrackNum).DefectArr(DefectsLoop).TopOrBottom)
                                counter += 1
                            End If
                        Catch
                        End Try
                    Next
                Next
            Catch
            End Try
        End If
        ' Sorting uses the default comparer of DrawStruct.Defects, so the draw order follows that
        ' type's comparison.
        Array.Sort(Of DrawStruct.Defects)(AllDefectsInThePlate)
        For TrackNum = 0 To TracksIndex
            For DefectsLoop = 0 To AllDefectsInThePlate.Length - 1
                DefectMaxLossIndex = AllDefectsInThePlate(DefectsLoop).Loss
                If DefectMaxLossIndex = 0 Then GoTo skipnext
                ' The bottom view hides defects wholly on the top surface (100 percent), and the
                ' top view hides those wholly on the bottom (0). Mixed ones show in both views.
                Select Case CommonAtt.CurrentSurface_3D
                    Case Common.SurfaceType.Bottom
                        If AllDefectsInThePlate(DefectsLoop).PercentageTopSurface = 100 Then GoTo skipnext
                    Case Common.SurfaceType.Top
                        If AllDefectsInThePlate(DefectsLoop).PercentageTopSurface = 0 Then GoTo skipnext
                End Select
                ' A MaxLossThreshold of 100 removes the upper limit, while the minimum still applies.
                If CommonAtt.MinLossThreshold <= DefectMaxLossIndex And (CommonAtt.MaxLossThreshold >= DefectMaxLossIndex Or CommonAtt.MaxLossThreshold = 100) Then
                    fillbrush.Color = drawCol.GetSurfaceIdentityColour(DefectMaxLossIndex, CInt(AllDefectsInThePlate(DefectsLoop).PercentageTopSurface), Colours)
                    r = AllDefectsInThePlate(DefectsLoop).Rect
                    ' Bloated defects are fixed-size circles centred on the rectangle's top-left
                    ' corner. Example: size 10 at (100, 50) fills an ellipse from (95, 45), 10 by
                    ' 10.
                    If CommonAtt.ShowBloatedDefects = True Then
                        r.Width = CommonAtt.BloatedDefectSize
                        r.Height = CommonAtt.BloatedDefectSize
                        r.X -= r.Width / 2
                        r.Y -= r.Height / 2
                        g.FillEllipse(fillbrush, r)
                    Else
                        g.FillRectangle(fillbrush, r)
                    End If

                End If
skipnext:
            Next
        Next

    End Sub
    Private Sub DrawAnnularDefects()
    End Sub
    ''' <summary>
    ''' Draws a vertical ruler on the plate bitmap itself, 10 px left of the top outer corner's X,
    ''' from bottom.Y (zero) up to Top.Y. Top is passed by value, so the shift does not reach the
    ''' caller's point. Small ticks are 8 px long and labelled ticks 20 px, both pointing left, with
    ''' labels 30 px left of the line.
    ''' </summary>
    Sub PrintVScaleAnnular(ByVal Pic As Control, g As Graphics, Top As PointF, bottom As PointF)
        Try
            Dim i As Integer = 0
            Dim font1 As Font = New Font("Arial", 6, FontStyle.Regular)
            Dim a As New AnnularStruct
            Dim width As Integer = 20
            Dim lim As Integer = 20
            Dim p As Pen = New Pen(Color.Black)
            Top.X = Top.X - (width / 2)
            g.DrawLine(p, Convert.ToInt32(Top.X), Convert.ToInt32(Top.Y), Convert.ToInt32(Top.X), Convert.ToInt32(bottom.Y))
            Dim ViewScale As Double = AnnularStruct.AnnPlate.PlateViewScale

            Toggle_Units()
            Dim vlimit As Integer
            ' Example: Top.Y 179, bottom.Y 278 and scale 0.1 give 990 mm. Metric then gives ten
            ' small ticks every 10 px up from 278, and labelled ticks at 278 and 228.
            vlimit = (bottom.Y - Top.Y) / ViewScale
            Dim ll As Integer
            For ll = 0 To vlimit Step smallStep
                g.DrawLine(Pens.Black, Top.X, Convert.ToSingle(bottom.Y - ((smallStep * i) * ViewScale)), Convert.ToSingle(Top.X - (lim * 0.4)), Convert.ToSingle(bottom.Y - ((smallStep * i) * ViewScale)))
                i = i + 1
            Next
            Dim j As Integer = 0
            Dim lll As Integer
            For lll = 0 To vlimit Step largeStep
                g.DrawString(Forms.FormParent.Measure_Display((j * largeStep)) & units, font1, Brushes.Black, Convert.ToInt32(Top.X - 30), bottom.Y - ((j * largeStep * ViewScale)) - font1.Height)
                g.DrawLine(Pens.Black, Top.X, Convert.ToSingle(bottom.Y - ((j * largeStep) * ViewScale)), Top.X - lim, Convert.ToSingle(bottom.Y - ((j * largeStep) * ViewScale)))
                j = j + 1
            Next
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Draws the horizontal ruler on the plate bitmap just below the inner edge, between farLeft
    ''' (corner B) and farRight (corner C). Start corner 2 puts zero at the left and counts right;
    ''' start corner 3 puts zero at the right and counts left; other values draw nothing. Both
    ''' points are passed by value, so the offsets below stay local.
    ''' </summary>
    Sub PrintHScaleAnnular(ByVal Pic As Control, g As Graphics, farLeft As PointF, farRight As PointF, ByVal AnnularNumber As Integer)

        Dim psp As New SinglePlateStruct
        Dim i As Integer = 0
        Dim font1 As Font = New Font("Arial", 6, FontStyle.Regular)
        Dim height As Integer = 20
        Dim lim As Integer = 20
        Dim a As New AnnularStruct
        Dim ViewScale As Double = AnnularStruct.AnnPlate.PlateViewScale
        Dim StartCorner As String
        Try

            If AnnularNumber < TankData.Annular_tracks.Annular.Length Then
                StartCorner = TankData.Annular_tracks.Annular(AnnularNumber).StartCorner
            Else
                StartCorner = 2
            End If
        Catch ex As Exception
            StartCorner = 2
        End Try
        ' A zero start corner means 2. A non-numeric one makes CDbl throw, which DrawAnnular's Try
        ' around this call absorbs, so no ruler appears.
        If CDbl(StartCorner) = 0 Then StartCorner = 2
        Toggle_Units()

        Select Case StartCorner
            Case Is = 2
                ' The baseline ends up 24 px below the edge (20 plus a fifth of lim). Small ticks
                ' run down to 28 px, labelled ticks to 38 px, and labels start at 40 px.
                farLeft.Y = farLeft.Y + height
                farRight.Y = farRight.Y + height
                g.DrawString("0" & units, font1, Brushes.Black, farLeft.X, farLeft.Y + lim)
                g.DrawLine(Pens.Black, farLeft.X, Convert.ToSingle(farLeft.Y + (lim * 0.2)), farRight.X, Convert.ToSingle(farRight.Y + (lim * 0.2)))
                ' Ruler length in millimetres. Example: B.X 259 and C.X 541 at 0.199 px/mm give
                ' about 1417 mm, so metric gives 15 small ticks about 20 px apart and labels at 0,
                ' 500 and 1000.
                Dim total As Double = (farRight.X - farLeft.X) / ViewScale
                Dim x As Double
                Dim sl As Integer
                For sl = 0 To total Step smallStep
                    Try
                        x = smallStep * i * ViewScale + farLeft.X
                        g.DrawLine(Pens.Black, Convert.ToSingle(x), Convert.ToSingle(farRight.Y + (lim * 0.2)), Convert.ToSingle(x), Convert.ToSingle(farRight.Y + (lim * 0.4)))
                        i = i + 1
                    Catch ex As Exception
                    End Try
                Next

                Dim j As Integer = 0
                Dim ll As Integer
                For ll = 0 To total Step largeStep
                    Try
                        x = j * largeStep * ViewScale + farLeft.X
                        g.DrawLine(Pens.Black, Convert.ToSingle(x), Convert.ToSingle(farRight.Y + (lim * 0.2)), Convert.ToSingle(x), Convert.ToSingle(farRight.Y + (lim * 0.9)))
                        g.DrawString(Forms.FormParent.Measure_Display(j * largeStep) & units, font1, Brushes.Black, CSng(x), farLeft.Y + lim)
                    Catch ex As Exception
                    End Try
                    j = j + 1
                Next
            Case Is = 3
                farLeft.Y = farLeft.Y + height
                farRight.Y = farRight.Y + height
                g.DrawString("0" & units, font1, Brushes.Black, farRight.X, farRight.Y + lim)
                g.DrawLine(Pens.Black, farLeft.X, Convert.ToSingle(farLeft.Y + (lim * 0.2)), farRight.X, Convert.ToSingle(farRight.Y + (lim * 0.2)))
                Dim total As Double = (farRight.X - farLeft.X) / ViewScale
                Dim x As Double
                Dim sl As Integer
                For sl = 0 To total Step smallStep
                    Try
                        ' Mirror of case 2, placing each tick by subtracting from farRight.X.
                        x = farRight.X - ((smallStep * i) * ViewScale)
                        g.DrawLine(Pens.Black, Convert.ToSingle(x), Convert.ToSingle(farRight.Y + (lim * 0.2)), Convert.ToSingle(x), Convert.ToSingle(farRight.Y + (lim * 0.4)))
                        i = i + 1
                    Catch ex As Exception
                    End Try
                Next
                Dim j As Integer = 0
                Dim ll As Integer
                For ll = 0 To total Step largeStep
                    Try
                        x = Convert.ToInt32(farRight.X - ((j * largeStep) * ViewScale))
                        g.DrawLine(Pens.Black, Convert.ToInt32(x), Convert.ToInt32(farRight.Y + (lim * 0.2)), Convert.ToInt32(x), Convert.ToInt32(farRight.Y + (lim * 0.9)))
                        g.DrawString(Forms.FormParent.Measure_Display(j * largeStep) & units, font1, Brushes.Black, CSng(x), farLeft.Y + lim)
                    Catch ex As Exception
                    End Try
                    j = j + 1
                Next
        End Select
    End Sub
    ''' <summary>
    ''' Marks the defect origin with a 40 px hatched circle centred on CommonAtt.AnnDefectOrigin (20
    ''' px each way), drawn with a 2 px black rim in the reference colour and hatch style. It must
    ''' run after AnnDefectOrigin has been set for the current annular.
    ''' </summary>
    Private Sub DrawPlateRef(g As Graphics)
        Dim pa As New SinglePlateStruct
        Dim pen1 As Pen = New Pen(Color.Black, 2)
        Dim reflefBrush As New System.Drawing.Drawing2D.HatchBrush(CommonAtt.RefHatchStyle, CommonAtt.RefColour, Color.White)
        Dim rect1 As New Rectangle
        Dim reflef As Integer = 20
        rect1.Width = 40
        rect1.Height = 40
        rect1.X = CommonAtt.AnnDefectOrigin.X - reflef
        rect1.Y = CommonAtt.AnnDefectOrigin.Y - reflef

        g.FillEllipse(reflefBrush, rect1)
        g.DrawEllipse(pen1, rect1)
    End Sub

    ''' <summary>
    ''' Draws the polygons stored for the current annular (CommonAtt.AnnularIndex) over the plate,
    ''' each filled in a loss colour and labelled with its index and loss. Polygon points are in
    ''' millimetres relative to the defect origin, with y pointing up. Polygons outside the loss
    ''' thresholds, or not on the surface being viewed, are skipped. Entries run from index 1, and
    ''' later ones paint over earlier ones.
    ''' </summary>
    Private Sub DrawPolygon(g As Graphics)
        Try
            If TankData.Tank.Annular.r(CommonAtt.AnnularIndex).Poly Is Nothing = True Then Exit Sub
            Dim a As New AnnularStruct
            Dim polynumofpoints As Integer = TankData.Tank.Annular.r(CommonAtt.AnnularIndex).Poly.Length - 1
            Dim i, j, loss As Integer
            Dim drcol As New ColourClass

            Dim fll As New Color
            Dim brsh As New SolidBrush(Color.Black)
            Dim pns As New Pen(Color.Black)

            Dim p, p2 As Point
            For i = 1 To polynumofpoints

                Dim pth As New Drawing2D.GraphicsPath

                ' Edges join point 0 through point Length - 2, and CloseFigure then joins back to
                ' point 0.
                For j = 0 To (TankData.Tank.Annular.r(CommonAtt.AnnularIndex).Poly(i).Poly.Length - 1) - 2


                    Dim scale As Double = 0
                    Dim o1 As Point
                    Dim sccoor As Point

                    o1 = CommonAtt.AnnDefectOrigin
                    scale = AnnularStruct.AnnPlate.PlateViewScale
                    sccoor = Forms.FormParent.CalculatePolygonAnnularPosition(CommonAtt.AnnularIndex)

                    Dim pt As Point = TankData.Tank.Annular.r(CommonAtt.AnnularIndex).Poly(i).Poly(j)
                    Dim pt2 As Point = TankData.Tank.Annular.r(CommonAtt.AnnularIndex).Poly(i).Poly(j + 1)

                    ' Each point is scaled to pixels, multiplied per axis by the factors from
                    ' CalculatePolygonAnnularPosition and offset from the origin, with y negated.
                    ' Example: origin (259, 278), scale 0.1, factors (1, 1) and point (200, 300)
                    ' give (279, 248).
                    p.X = o1.X + (scale * pt.X * sccoor.X)
                    p.Y = o1.Y + (scale * -pt.Y * sccoor.Y)
                    p2.X = o1.X + (scale * pt2.X * sccoor.X)
                    p2.Y = o1.Y + (scale * -pt2.Y * sccoor.Y)
                    pth.AddLine(p, p2)
                Next
                pth.CloseFigure()
                ' The label becomes part of the path at p, the start of the last edge added, so it
                ' is filled and outlined in the polygon's colour.
                pth.AddString(i.ToString & ", (" & TankData.Tank.Annular.r(CommonAtt.AnnularIndex).Poly(i).Loss.ToString & " %)", FontFamily.GenericSansSerif, 0, 10, p, StringFormat.GenericDefault)
                ' Antialiasing stays set on g for all later drawing in DrawAnnular.
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                loss = TankData.Tank.Annular.r(CommonAtt.AnnularIndex).Poly(i).Loss
                If CommonAtt.MinLossThreshold <= loss And (CommonAtt.MaxLossThreshold >= loss Or CommonAtt.MaxLossThreshold = 100) Then
                    Select Case CommonAtt.CurrentSurface_3D
                        ' With both surfaces shown, the colour comes from SelectColour's fixed
                        ' loss bands. The bottom view only draws polygons with SurfaceOrigin 0,
                        ' and the top view only those marked with the top surface setting. Any
                        ' other surface type draws every polygon with the surface identity colour.
                        Case Common.SurfaceType.Both
                            fll = SelectColour(loss)
                            brsh.Color = fll
                            pns.Color = Color.Black
                            g.FillPath(brsh, pth)
                            g.DrawPath(pns, pth)
                        Case Common.SurfaceType.Bottom
                            If TankData.Tank.Annular.r(CommonAtt.AnnularIndex).Poly(i).SurfaceOrigin <> 0 Then GoTo nc
                            fll = drcol.GetSurfaceIdentityColour(loss, TankData.Tank.Annular.r(CommonAtt.AnnularIndex).Poly(i).SurfaceOrigin, ColourClass.DefectDrawingColour.Colour)
                            brsh.Color = fll
                            pns.Color = Color.Black
                            g.FillPath(brsh, pth)
                            g.DrawPath(pns, pth)
                        Case Common.SurfaceType.Top
                            If TankData.Tank.Annular.r(CommonAtt.AnnularIndex).Poly(i).SurfaceOrigin <> SurfaceSetting.SurfaceDataSetting.Top Then GoTo nc
                            fll = drcol.GetSurfaceIdentityColour(loss, TankData.Tank.Annular.r(CommonAtt.AnnularIndex).Poly(i).SurfaceOrigin, ColourClass.DefectDrawingColour.Colour)
                            brsh.Color = fll
                            pns.Color = Color.Black
                            g.FillPath(brsh, pth)
                            g.DrawPath(pns, pth)
                        Case Else
                            fll = drcol.GetSurfaceIdentityColour(loss, TankData.Tank.Annular.r(CommonAtt.AnnularIndex).Poly(i).SurfaceOrigin, ColourClass.DefectDrawingColour.Colour)
                            brsh.Color = fll
                            pns.Color = Color.Black
                            g.FillPath(brsh, pth)
                            g.DrawPath(pns, pth)
                    End Select
                End If
nc:
                pth.Dispose()
            Next
            brsh.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns the index of the polygon of annular AnnularNumber that contains screen point (X, Y).
    ''' It returns 0 when none contains it, when there are none, or when reading fails. Points are
    ''' mapped with the caller's Scale and Origin, as x = X times Scale plus Origin.X and y =
    ''' Origin.Y minus Y times Scale, without per-axis factors, using the same edges as DrawPolygon.
    ''' Searching from the last polygon down returns the one drawn on top where polygons overlap.
    ''' </summary>
    Public Function CheckPolygon(ByVal X As Integer, ByVal Y As Integer, ByVal AnnularNumber As Integer, ByVal Scale As Double, ByVal Origin As Point) As Integer
        Try
            If TankData.Tank.Annular.r(AnnularNumber).Poly Is Nothing Then Return 0
            Dim a As New AnnularStruct
            Dim polynumofpoints As Integer = TankData.Tank.Annular.r(AnnularNumber).Poly.Length - 1
            Dim j As Integer

            Dim p, p2 As Point
            For i = polynumofpoints To 1 Step -1
                Dim pth As New Drawing2D.GraphicsPath
                For j = 0 To (TankData.Tank.Annular.r(AnnularNumber).Poly(i).Poly.Length - 1) - 2

                    p.X = (TankData.Tank.Annular.r(AnnularNumber).Poly(i).Poly(j).X * Scale) + Origin.X
                    p.Y = Origin.Y - (TankData.Tank.Annular.r(AnnularNumber).Poly(i).Poly(j).Y * Scale)
                    p2.X = (TankData.Tank.Annular.r(AnnularNumber).Poly(i).Poly(j + 1).X * Scale) + Origin.X
                    p2.Y = Origin.Y - (TankData.Tank.Annular.r(AnnularNumber).Poly(i).Poly(j + 1).Y * Scale)
                    pth.AddLine(p, p2)
                Next
                pth.CloseFigure()
                ' IsVisible uses the path's default alternate fill mode. Example: a square from 0
                ' to 100 mm at scale 1 with origin (0, 200) covers x 0 to 100 and y 100 to 200, so
                ' point (50, 150) is a hit.
                Dim res As Boolean = pth.IsVisible(X, Y)
                pth.Dispose()
                If res = True Then Return i
            Next
        Catch ex As Exception

        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Maps a loss percentage to a band colour: one colour below 20, 10-wide bands up to 90, and
    ''' one colour for 90 or more. Example: 35 gives Less40, and a negative value gives Less20.
    ''' </summary>
    Private Function SelectColour(ByVal Val As Integer) As Color
        Dim drawcol As New ColourClass
        Dim fillColour As Color
        Select Case Val
            Case Is < 20
                fillColour = ColourClass.Colour.Less20
            Case Is < 30
                fillColour = ColourClass.Colour.Less30
            Case Is < 40
                fillColour = ColourClass.Colour.Less40
            Case Is < 50
                fillColour = ColourClass.Colour.Less50
            Case Is < 60
                fillColour = ColourClass.Colour.Less60
            Case Is < 70
                fillColour = ColourClass.Colour.Less70
            Case Is < 80
                fillColour = ColourClass.Colour.Less80
            Case Is < 90
                fillColour = ColourClass.Colour.Less90
            Case Is >= 90
                fillColour = ColourClass.Colour.Less100
        End Select
        Return fillColour
    End Function


    ''' <summary>
    ''' Shows the plate outline as a 2 px red path over a copy of the cached PLATEBMP and puts the
    ''' result into ctrl.Image. The outline uses the annular view pan offsets because
    ''' DrawAnnularPath is called with AsEditData False.
    ''' </summary>
    Sub DrawMovePath(ctrl As PictureBox)
        Try

            Dim annbmp As New Bitmap(CommonAttributes.PLATEBMP.Width, CommonAttributes.PLATEBMP.Height)
            Dim gr As Graphics = Graphics.FromImage(annbmp)
            Dim mPath As New Drawing2D.GraphicsPath
            mPath = DrawAnnularPath(mPath, ctrl, False)

            gr.DrawImage(CommonAttributes.PLATEBMP, 0, 0)

            Dim pn As New Pen(Color.Red)
            pn.Width = 2
            gr.DrawPath(pn, mPath)
            ctrl.Image = annbmp.Clone
            ctrl.Update()
            mPath.Dispose()
            gr.Flush()
            gr.Dispose()
            pn.Dispose()
            annbmp.Dispose()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Appends the plate sector outline to gpa and returns it, using the same corner formulas as
    ''' DrawAnnular. The corner variables here are local, so the shared corner fields are left
    ''' alone. The inner edge is a straight line from B to C whatever the annular type. It still
    ''' calls SetScale, so PlateViewScale changes, and it sets AnnularScaled to
    ''' CommonAtt.AnnularScale. On an exception the new empty path rf is returned instead of gpa.
    ''' </summary>
    Function DrawAnnularPath(gpa As Drawing2D.GraphicsPath, ctrl As Control, ByVal AsEditData As Boolean) As Drawing2D.GraphicsPath
        Dim rf As New Drawing2D.GraphicsPath
        Try

            'Calculate the coords of the TopPoint Bottom,Right and Left points.
            Dim a As New AnnularStruct
            SetScale(ctrl, ctrl.Height / 2, CommonAtt.AnnularScale * 0.7)
            AnnularScaled = CommonAtt.AnnularScale
            Dim ScaledAnnularWidth As Integer = TankData.Tank.Annular.Width * AnnularStruct.AnnPlate.PlateViewScale
            Dim ScaledWidth As Double = TankData.Tank.Annular.Width * AnnularStruct.AnnPlate.PlateViewScale 'Fix vertical position of inner diameter
            Dim PlateDefectBMP As New Bitmap(ctrl.Width, ctrl.Height)
            Dim g As Graphics = Graphics.FromImage(PlateDefectBMP)
            g.Clear(Color.White)
            g.Dispose()
            PlateDefectBMP.Dispose()

            Dim defangle As Double = (360 / TankData.Tank.Annular.NoOfPlates) / 2 * (Math.PI / 180)
            Dim DefectRadianAngle As Double = -defangle
            Dim DefectRadianAngle2 As Double = defangle
            Dim ScaledLength As Integer = TankData.Tank.Annular.InnerDiameter * AnnularStruct.AnnPlate.PlateViewScale
            Dim TankRadius As Integer = ScaledLength / 2
            Dim TankRadius2 As Integer = TankRadius - (ScaledAnnularWidth)
            Dim TankOriginX As Double
            Dim TankOriginY As Double
            If AsEditData = True Then
                TankOriginX = ctrl.Width / 2 + CommonAtt.EditOffsetX
                TankOriginY = ctrl.Height / 3 + TankRadius + CommonAtt.EditOffsety
            Else
                TankOriginX = ctrl.Width / 2 + CommonAtt.AnnularViewX
                TankOriginY = ctrl.Height / 3 + TankRadius + CommonAtt.AnnularViewY
            End If
            TankOriginY -= ScaledWidth / 3
            Dim AnnRecti As New Rectangle
            AnnRecti.X = TankOriginX - TankRadius
            AnnRecti.Y = TankOriginY - TankRadius
            AnnRecti.Width = ScaledLength
            AnnRecti.Height = ScaledLength


            Dim AX As Integer
            Dim AY As Integer
            Dim BX As Integer
            Dim BY As Integer
            Dim CX As Integer
            Dim CY As Integer
            Dim DX As Integer
            Dim DY As Integer
            AX = TankOriginX + (TankRadius * Math.Sin(DefectRadianAngle))
            AY = TankOriginY - (TankRadius * Math.Cos(DefectRadianAngle))
            BX = TankOriginX + (TankRadius2 * Math.Sin(DefectRadianAngle))
            BY = TankOriginY - (TankRadius2 * Math.Cos(DefectRadianAngle))
            CX = TankOriginX + (TankRadius2 * Math.Sin(DefectRadianAngle2))
            CY = TankOriginY - (TankRadius2 * Math.Cos(DefectRadianAngle2))
            DX = TankOriginX + (TankRadius * Math.Sin(DefectRadianAngle2))
            DY = TankOriginY - (TankRadius * Math.Cos(DefectRadianAngle2))

            gpa.StartFigure()
            gpa.AddLine(BX, BY, AX, AY)
            gpa.AddArc(AnnRecti, Convert.ToSingle(DefectRadianAngle * (180 / Math.PI) - 90), Convert.ToSingle(360 / TankData.Tank.Annular.NoOfPlates))
            gpa.AddLine(DX, DY, CX, CY)

            gpa.AddLine(BX, BY, CX, CY)
            gpa.CloseFigure()
            rf = gpa


        Catch ex As Exception

        End Try

        Return rf

    End Function

    ''' <summary>
    ''' Returns half the scaled inner diameter minus half the scaled annular width and half the
    ''' control height. Example: InnerDiameter 20000, width 1000, scale 0.1 and height 600 give 1000
    ''' - 50 - 300 = 650.
    ''' </summary>
    Private Function FindCY(ByVal Ctrl As Control) As Double
        Dim a As New AnnularStruct
        Dim CY As Double
        CY = -(CInt(TankData.Tank.Annular.Width) * AnnularStruct.AnnPlate.PlateViewScale / 2) - Ctrl.Height / 2 + (TankData.Tank.Annular.InnerDiameter * AnnularStruct.AnnPlate.PlateViewScale / 2)
        Return CY
    End Function

End Class
