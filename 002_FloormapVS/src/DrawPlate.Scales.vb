' Draws the horizontal and vertical rulers beside the plate view from the plate's pixel rectangle
' PlateCoor.PlateDimens, its Scale, and the corner named by PlateCoor.PlateRef. That corner
' decides whether distances grow rightward or leftward, and downward or upward. Each full redraw
' first calls Toggle_Units, which sets the label suffix and the small and large tick spacings that
' every loop steps by. The full redraws keep a clone of the finished bitmap in HorScaleBMP or
' VertScaleBMP, show it in the parent form's scale boxes and set HScaleIsDrawn or VScaleIsDrawn.
' The two-argument DrawHScale then moves a blue mouse marker by restoring one pixel column from
' HorScaleBMP, so it does nothing until the full horizontal redraw has run.
Option Explicit On
Imports Newtonsoft.Json
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports FloormapVS.Forms
Imports FloormapVS.SinglePlateStruct
Imports FloormapVS.Common
Imports FloormapVS.Common.CommonAttributes
Imports FloormapVS.Forms.FormSetting
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Math


Partial Public Class DrawPlate
    Inherits FillGraphicData

    ''' <summary>
    ''' Rebuilds the whole horizontal ruler off-screen and publishes it to FormParent.HorScaleBox;
    ''' Pic only supplies the width and height of the bitmap.
    ''' </summary>
    Sub DrawHScale(ByVal Pic As PictureBox)
        ' Labels are formatted by FormParent.Measure_Display and the result lands in its scale
        ' box, so without a parent form nothing is drawn and HScaleIsDrawn keeps its old value.
        If FormParent Is Nothing Then Exit Sub
        Dim scaleBMP As New Bitmap(Pic.Width, Pic.Height)
        Dim scaleBMPG As Graphics = Graphics.FromImage(scaleBMP)
        Dim scaleTextF As Font = New Font("Arial", 6.0F, FontStyle.Regular)
        scaleBMPG.Clear(Color.White)

        Dim Counter As Integer = 0
        ' Must run before the loops below, because smallStep and largeStep are their Step values
        ' and units is appended to every label.
        Toggle_Units()


        ' The reference corner fixes the zero end: BL and TL measure rightward from
        ' PlateDimens.Left, BR and TR leftward from PlateDimens.Right; any other value leaves a
        ' blank white ruler that is still stored and flagged as drawn.
        Select Case PlateCoor.PlateRef
            Case "BL"
                ' DrawString anchors text at its top-left corner, so each label starts at its tick
                ' and extends to the right, a quarter of the height down.
                scaleBMPG.DrawString("0" & units, scaleTextF, Brushes.Black, PlateCoor.PlateDimens.Left, Pic.Height * 0.25)
                scaleBMPG.DrawLine(Pens.Black, PlateCoor.PlateDimens.Left, 0, PlateCoor.PlateDimens.Left, Pic.Height)

                ' Plate width converted from pixels into measuring units by dividing by Scale, the
                ' pixels-per-unit factor used in every x below; for example 400 px at Scale 0.2
                ' gives 2000, so metric small ticks run 0 to 2000 step 100, which is 21 ticks 20
                ' px apart.
                Dim lengthCount As Integer = Round(PlateCoor.PlateDimens.Width / PlateCoor.Scale)

                'draw small ticks.
                For SmallLoop = 0 To lengthCount Step Round(smallStep)
                    ' Position comes from Counter times the exact step rather than from the loop
                    ' variable, so a fractional imperial step of 25.4 is placed exactly while the
                    ' number of iterations follows the rounded step of 25.
                    x = smallStep * Counter * PlateCoor.Scale + PlateCoor.PlateDimens.Left
                    ' Small ticks fill only the bottom quarter of the strip, from three quarters
                    ' of the height down to the edge.
                    scaleBMPG.DrawLine(Pens.Black, x, Convert.ToInt32(Pic.Height / 4 * 3), x, Pic.Height)

                    Counter += 1
                Next


                ' Counter is shared by both loops, so it must be reset or the large ticks would
                ' start where the small ones ended instead of at the origin.
                Counter = 0
                For k = 0 To lengthCount Step Round(largeStep)
                    ' Metric example at Scale 0.2: Counter 3 gives x = Left + 500 * 3 * 0.2 = Left
                    ' + 300, labelled Measure_Display(1500).
                    x = largeStep * Counter * PlateCoor.Scale + PlateCoor.PlateDimens.Left
                    ' Large ticks span the lower half, twice the length of small ticks, so they
                    ' stand out where both coincide.
                    scaleBMPG.DrawLine(Pens.Black, x, Convert.ToSingle(Pic.Height / 2), x, Convert.ToSingle(Pic.Height))
                    scaleBMPG.DrawString(FormParent.Measure_Display(largeStep * Counter) & units, scaleTextF, Brushes.Black, x, Pic.Height * 0.25)

                    Counter += 1
                Next

            ' Mirror of BL: offsets are subtracted from PlateDimens.Right so distances grow toward
            ' the left edge.
            Case "BR"
                scaleBMPG.DrawString("0" & units, scaleTextF, Brushes.Black, PlateCoor.PlateDimens.Right, Pic.Height * 0.25)
                scaleBMPG.DrawLine(Pens.Black, PlateCoor.PlateDimens.Right, 0, PlateCoor.PlateDimens.Right, Pic.Height)
                Dim lengthCount As Integer = Round(PlateCoor.PlateDimens.Width / PlateCoor.Scale)


                'draw small ticks.
                For j = 0 To lengthCount Step Round(smallStep)
                    ' With Right at 500 px and Scale 0.2, metric Counter 4 lands at x = 500 - 100
                    ' * 4 * 0.2 = 420.
                    x = PlateCoor.PlateDimens.Right - smallStep * Counter * PlateCoor.Scale
                    scaleBMPG.DrawLine(Pens.Black, x, Convert.ToSingle(Pic.Height / 4 * 3), x, Convert.ToSingle(Pic.Height))

                    Counter += 1
                Next

                Counter = 0
                For k = 0 To lengthCount Step Round(largeStep)
                    ' Metric Counter 2 at Scale 0.2 gives x = Right - 200, labelled
                    ' Measure_Display(1000).
                    x = PlateCoor.PlateDimens.Right - Counter * largeStep * PlateCoor.Scale
                    scaleBMPG.DrawLine(Pens.Black, x, Convert.ToSingle(Pic.Height / 2), x, Convert.ToSingle(Pic.Height))
                    scaleBMPG.DrawString(FormParent.Measure_Display(largeStep * Counter) & units, scaleTextF, Brushes.Black, x, Pic.Height * 0.25)

                    Counter += 1
                Next

            ' Same horizontal layout as BR; whether the corner is top or bottom only matters to
            ' the vertical ruler.
            Case "TR"
                scaleBMPG.DrawString("0" & units, scaleTextF, Brushes.Black, PlateCoor.PlateDimens.Right, Pic.Height * 0.25)
                scaleBMPG.DrawLine(Pens.Black, PlateCoor.PlateDimens.Right, 0, PlateCoor.PlateDimens.Right, Pic.Height)
                Dim lengthCount As Integer = Round(PlateCoor.PlateDimens.Width / PlateCoor.Scale)

                'draw small ticks.
                For j = 0 To lengthCount Step Round(smallStep)
                    x = PlateCoor.PlateDimens.Right - smallStep * Counter * PlateCoor.Scale
                    scaleBMPG.DrawLine(Pens.Black, x, Convert.ToInt32(Pic.Height / 4 * 3), x, Pic.Height)

                    Counter += 1
                Next

                Counter = 0
                For k = 0 To lengthCount Step Round(largeStep)
                    x = PlateCoor.PlateDimens.Right - largeStep * Counter * PlateCoor.Scale
                    scaleBMPG.DrawLine(Pens.Black, x, Convert.ToSingle(Pic.Height / 2), x, Convert.ToSingle(Pic.Height))
                    scaleBMPG.DrawString(FormParent.Measure_Display(largeStep * Counter) & units, scaleTextF, Brushes.Black, x, Pic.Height * 0.25)

                    Counter += 1
                Next

            ' Same horizontal layout as BL, measuring rightward from the left edge.
            Case "TL"
                scaleBMPG.DrawString("0" & units, scaleTextF, Brushes.Black, PlateCoor.PlateDimens.Left, Pic.Height * 0.25)
                scaleBMPG.DrawLine(Pens.Black, PlateCoor.PlateDimens.Left, 0, PlateCoor.PlateDimens.Left, Pic.Height)

                Dim lengthCount As Integer = Round(PlateCoor.PlateDimens.Width / PlateCoor.Scale)

                'draw small ticks.
                For j = 0 To lengthCount Step Round(smallStep)
                    x = smallStep * Counter * PlateCoor.Scale + PlateCoor.PlateDimens.Left
                    scaleBMPG.DrawLine(Pens.Black, x, Convert.ToInt32(Pic.Height / 4 * 3), x, Pic.Height)

                    Counter += 1
                Next

                Counter = 0
                For k = 0 To lengthCount Step Round(largeStep)
                    x = largeStep * Counter * PlateCoor.Scale + PlateCoor.PlateDimens.Left
                    scaleBMPG.DrawLine(Pens.Black, x, Convert.ToSingle(Pic.Height / 2), x, Convert.ToSingle(Pic.Height))
                    scaleBMPG.DrawString(FormParent.Measure_Display(largeStep * Counter) & units, scaleTextF, Brushes.Black, x, Pic.Height * 0.25)

                    Counter += 1
                Next

        End Select

        ' A clone is kept because scaleBMP is disposed below; HorScaleBMP stays alive as the box
        ' image and as the pixel source that the mouse-marker overload copies from.
        HorScaleBMP = DirectCast(scaleBMP.Clone, Bitmap)
        FormParent.HorScaleBox.Image = HorScaleBMP
        ' Update forces the box to repaint now rather than waiting for the next paint message.
        FormParent.HorScaleBox.Update()

        scaleBMPG.Dispose()
        scaleTextF.Dispose()
        scaleBMP.Dispose()
        GC.Collect()
        ' Enables the mouse-marker overload of DrawHScale, which exits until this flag is set.
        HScaleIsDrawn = True
    End Sub

    'new version, draw Bitmap stored in HorScale to start with and then make an overlay.
    Sub DrawHScale(ByVal Pic As PictureBox, ByVal MouseX As Integer)

        'check if necessary stuff is initialized
        If FormParent Is Nothing OrElse HScaleIsDrawn = False Then Exit Sub

        ' Only a 1-pixel-wide strip changes per mouse move: the column under the previous marker
        ' is restored from HorScaleBMP, then a new blue line is drawn, which avoids redrawing the
        ' whole ruler.
        Dim MouseCross As Rectangle
        ' Drawing through CreateGraphics goes straight to the screen and is not kept in the box's
        ' Image, so any later repaint of the control shows the plain ruler without the marker.
        Dim Pic_G As Graphics = Pic.CreateGraphics
        Dim scaleTextF As Font = New Font("Arial", 6.0F, FontStyle.Regular)

        'reset previous drawing.
        MouseCross.X = PrevHScalePos
        MouseCross.Y = 0
        MouseCross.Width = 1
        MouseCross.Height = Pic.Height
        ' Source and destination rectangles are the same, so the stored pixels are copied back to
        ' the identical spot; this lines up only while HorScaleBMP matches the current size of
        ' Pic.
        Pic_G.DrawImage(HorScaleBMP, MouseCross, MouseCross, GraphicsUnit.Pixel)

        'Draw new location.
        Pic_G.DrawLine(Pens.Blue, MouseX, 0, MouseX, Pic.Height)
        ' Remembered so that the next call can erase this line by restoring this column.
        PrevHScalePos = MouseX
        Pic_G.Dispose()
        scaleTextF.Dispose()
        GC.Collect()
    End Sub

    'OLDER draw overlay on horizontal scale.
    Sub OLDDrawHScale(ByVal Pic As PictureBox, ByVal MouseX As Integer)
        ' Redraws the whole ruler with the blue marker baked in on every call and paints it
        ' straight onto Pic. It neither calls Toggle_Units nor checks FormParent, so it relies on
        ' units, smallStep and largeStep left by an earlier Toggle_Units call and on a parent form
        ' being set.
        Dim scaleBMP As New Bitmap(Pic.Width, Pic.Height)
        Dim scaleBMPG As Graphics = Graphics.FromImage(scaleBMP)
        Dim scaleTextF As Font = New Font("Arial", 6.0F, FontStyle.Regular)

        scaleBMPG.Clear(Color.White)
        Dim Counter As Integer = 0

        Select Case PlateCoor.PlateRef
            Case "BL"
                scaleBMPG.DrawString("0" & units, scaleTextF, Brushes.Black, PlateCoor.PlateDimens.Left, Pic.Height * 0.25)
                scaleBMPG.DrawLine(Pens.Black, PlateCoor.PlateDimens.Left, 0, PlateCoor.PlateDimens.Left, Pic.Height)

                Dim lengthCount As Integer = Round(PlateCoor.PlateDimens.Width / PlateCoor.Scale)

                'draw small ticks.
                For j = 0 To lengthCount Step Round(smallStep)
                    x = smallStep * Counter * PlateCoor.Scale + PlateCoor.PlateDimens.Left
                    scaleBMPG.DrawLine(Pens.Black, x, Convert.ToInt32(Pic.Height / 4 * 3), x, Pic.Height)

                    Counter += 1
                Next
                For k = 0 To lengthCount Step Round(largeStep)
                    ' Here large ticks take their position and label directly from k, which steps
                    ' by the rounded largeStep: metric gives 0, 500, 1000, as DrawHScale does,
                    ' while imperial steps by 305.
                    x = (k * PlateCoor.Scale) + PlateCoor.PlateDimens.Left
                    scaleBMPG.DrawLine(Pens.Black, x, Convert.ToInt32(Pic.Height / 2), x, Pic.Height)
                    scaleBMPG.DrawString(FormParent.Measure_Display(k) & units, scaleTextF, Brushes.Black, x, Pic.Height * 0.25)

                Next

                ' The marker is drawn into the same bitmap as the ticks, so every mouse move costs
                ' a full ruler redraw.
                scaleBMPG.DrawLine(Pens.Blue, MouseX, 0, MouseX, Pic.Height)

            Case "BR"
                scaleBMPG.DrawString("0" & units, scaleTextF, Brushes.Black, PlateCoor.PlateDimens.Right, Pic.Height * 0.25)
                scaleBMPG.DrawLine(Pens.Black, PlateCoor.PlateDimens.Right, 0, PlateCoor.PlateDimens.Right, Pic.Height)
                Dim lengthCount As Integer = Round(PlateCoor.PlateDimens.Width / PlateCoor.Scale)


                'draw small ticks.
                For j = 0 To lengthCount Step Round(smallStep)
                    x = PlateCoor.PlateDimens.Right - smallStep * Counter * PlateCoor.Scale
                    scaleBMPG.DrawLine(Pens.Black, x, Convert.ToInt32(Pic.Height / 4 * 3), x, Pic.Height)

                    Counter += 1
                Next

                For k = 0 To lengthCount Step Round(largeStep)
                    ' Mirror of the BL case: Right minus k pixels-per-unit, so label k sits k
                    ' units left of the right edge.
                    x = PlateCoor.PlateDimens.Right - k * PlateCoor.Scale
                    scaleBMPG.DrawLine(Pens.Black, x, Convert.ToInt32(Pic.Height / 2), x, Pic.Height)
                    scaleBMPG.DrawString(FormParent.Measure_Display(k) & units, scaleTextF, Brushes.Black, x, Pic.Height * 0.25)

                Next

                scaleBMPG.DrawLine(Pens.Blue, MouseX, 0, MouseX, Pic.Height)

            Case "TR"

                scaleBMPG.DrawString("0" & units, scaleTextF, Brushes.Black, PlateCoor.PlateDimens.Right, Pic.Height * 0.25)
                scaleBMPG.DrawLine(Pens.Black, PlateCoor.PlateDimens.Right, 0, PlateCoor.PlateDimens.Right, Pic.Height)
                Dim lengthCount As Integer = Round(PlateCoor.PlateDimens.Width / PlateCoor.Scale)

                'draw small ticks.
                For j = 0 To lengthCount Step Round(smallStep)
                    x = PlateCoor.PlateDimens.Right - smallStep * Counter * PlateCoor.Scale
                    scaleBMPG.DrawLine(Pens.Black, x, Convert.ToInt32(Pic.Height / 4 * 3), x, Pic.Height)

                    Counter += 1
                Next

                For k = 0 To lengthCount Step Round(largeStep)
                    x = PlateCoor.PlateDimens.Right - k * PlateCoor.Scale
                    scaleBMPG.DrawLine(Pens.Black, x, Convert.ToInt32(Pic.Height / 2), x, Pic.Height)
                    scaleBMPG.DrawString(FormParent.Measure_Display(k) & units, scaleTextF, Brushes.Black, x, Pic.Height * 0.25)

                Next

                scaleBMPG.DrawLine(Pens.Blue, MouseX, 0, MouseX, Pic.Height)

            Case "TL"
                scaleBMPG.DrawString("0" & units, scaleTextF, Brushes.Black, PlateCoor.PlateDimens.Left, Pic.Height * 0.25)
                scaleBMPG.DrawLine(Pens.Black, PlateCoor.PlateDimens.Left, 0, PlateCoor.PlateDimens.Left, Pic.Height)

                Dim lengthCount As Integer = Round(PlateCoor.PlateDimens.Width / PlateCoor.Scale)

                'draw small ticks.
                For j = 0 To lengthCount Step Round(smallStep)
                    x = smallStep * Counter * PlateCoor.Scale + PlateCoor.PlateDimens.Left
                    scaleBMPG.DrawLine(Pens.Black, x, Convert.ToInt32(Pic.Height / 4 * 3), x, Pic.Height)

                    Counter += 1
                Next


                For k = 0 To lengthCount Step Round(largeStep)
                    x = k * PlateCoor.Scale + PlateCoor.PlateDimens.Left
                    scaleBMPG.DrawLine(Pens.Black, x, Convert.ToInt32(Pic.Height / 2), x, Pic.Height)
                    scaleBMPG.DrawString(FormParent.Measure_Display(k) & units, scaleTextF, Brushes.Black, x, Pic.Height * 0.25)

                Next

                scaleBMPG.DrawLine(Pens.Blue, MouseX, 0, MouseX, Pic.Height)
        End Select

        ' The finished bitmap is painted in one call, so the ruler and the marker appear together
        ' on the control.
        Using Pic_G As Graphics = Pic.CreateGraphics
            Pic_G.DrawImage(scaleBMP, 0, 0)
        End Using

        'Clean-up.
        scaleBMPG.Dispose()
        scaleTextF.Dispose()
        scaleBMP.Dispose()
        GC.Collect()
    End Sub


    ''' <summary>
    ''' Sets the label suffix and tick spacings from the current unit setting; the spacings are in
    ''' the units that plate pixels are divided into by Scale, and the inline notes make them
    ''' millimetres (metric 100 and 500, imperial 25.4 and 304.8).
    ''' </summary>
    Sub Toggle_Units()
        units = CommonAtt.UnitTxt
        Select Case CommonAtt.CurrentUnits
            Case Unit.Metric
                smallStep = 100 '10cm
                largeStep = 500 '50cm
            Case Unit.Imperial
                smallStep = 25.4 '1 inch
                largeStep = 304.8 '12inch
            ' Any other unit value falls back to the metric spacing, so the Step values used by
            ' the drawing loops are always set and non-zero after this call.
            Case Else
                smallStep = 100 '10cm
                largeStep = 500 '50cm
        End Select
    End Sub

    ''' <summary>
    ''' Vertical counterpart of the full DrawHScale, drawing along y and publishing to
    ''' FormParent.VerScaleBox; as there, Pic only supplies the bitmap size.
    ''' </summary>
    Sub DrawVScale(ByVal Pic As PictureBox)
        If FormParent Is Nothing Then Exit Sub

        Dim VScaleBMP As New Bitmap(Pic.Width, Pic.Height)
        Dim VScaleG As Graphics = Graphics.FromImage(VScaleBMP)
        Dim Counter As Integer = 0
        VScaleG.Clear(Color.White)

        Dim VScaleFont As Font = New Font("Arial", 6.0F, FontStyle.Regular)
        Toggle_Units()

        ' TL and TR measure downward from PlateDimens.Top, BL and BR upward from
        ' PlateDimens.Bottom; any other value leaves a blank ruler that is still published and
        ' flagged.
        Select Case PlateCoor.PlateRef
            Case "TL"


                ' Plate height in units, using the same pixels-to-units division as the horizontal
                ' ruler.
                Dim hCountLength As Integer = Round(PlateCoor.PlateDimens.Height / PlateCoor.Scale)
                VScaleG.DrawString("0" & units, VScaleFont, Brushes.Black, 0, PlateCoor.PlateDimens.Top - VScaleFont.Height)
                VScaleG.DrawLine(Pens.Black, 0, PlateCoor.PlateDimens.Top, Pic.Height, PlateCoor.PlateDimens.Top)


                'draw small ticks.
                For j = 0 To hCountLength Step Round(smallStep)
                    ' Small ticks run from three quarters of the width to the right edge at y =
                    ' Top + smallStep * Counter * Scale; the \ operator is integer division, so a
                    ' 30 px box starts them at 21 here and at 22.5 in the bottom cases, which use
                    ' /.
                    VScaleG.DrawLine(Pens.Black, Convert.ToSingle(Pic.Width \ 4 * 3), Convert.ToSingle((smallStep * Counter * PlateCoor.Scale) + PlateCoor.PlateDimens.Top), Convert.ToSingle(Pic.Width), Convert.ToSingle((smallStep * Counter * PlateCoor.Scale) + PlateCoor.PlateDimens.Top))
                    Counter += 1
                Next

                Counter = 0
                For k = 0 To hCountLength Step Round(largeStep)
                    ' The label's y is the tick's y minus the font height, so the text sits just
                    ' above its line; Counter * largeStep is the distance in units passed to
                    ' Measure_Display.
                    VScaleG.DrawString(FormParent.Measure_Display(Counter * largeStep) & units, VScaleFont, Brushes.Black, 0, Convert.ToSingle(Counter * largeStep * PlateCoor.Scale + PlateCoor.PlateDimens.Top) - VScaleFont.Height)
                    VScaleG.DrawLine(Pens.Black, Convert.ToSingle(Pic.Width \ 2), Convert.ToSingle(Counter * largeStep * PlateCoor.Scale + PlateCoor.PlateDimens.Top), Convert.ToSingle(Pic.Width), Convert.ToSingle(Counter * largeStep * PlateCoor.Scale + PlateCoor.PlateDimens.Top))
                    Counter += 1
                Next

            Case "TR"
                VScaleG.DrawString("0" & units, VScaleFont, Brushes.Black, 0, PlateCoor.PlateDimens.Top - VScaleFont.Height)
                VScaleG.DrawLine(Pens.Black, 0, PlateCoor.PlateDimens.Top, Pic.Height, PlateCoor.PlateDimens.Top)
                Dim lengthCount As Integer = Round(PlateCoor.PlateDimens.Height / PlateCoor.Scale)


                'draw small ticks.
                For j = 0 To lengthCount Step Round(smallStep)
                    VScaleG.DrawLine(Pens.Black, Convert.ToSingle(Pic.Width \ 4 * 3), Convert.ToSingle((smallStep * Counter * PlateCoor.Scale) + PlateCoor.PlateDimens.Top), Convert.ToSingle(Pic.Width), Convert.ToSingle((smallStep * Counter * PlateCoor.Scale) + PlateCoor.PlateDimens.Top))
                    Counter += 1
                Next


                Counter = 0
                For k = 0 To lengthCount Step Round(largeStep)
                    VScaleG.DrawString(FormParent.Measure_Display(Counter * largeStep) & units, VScaleFont, Brushes.Black, 0, Convert.ToSingle(Counter * largeStep * PlateCoor.Scale + PlateCoor.PlateDimens.Top) - VScaleFont.Height)
                    VScaleG.DrawLine(Pens.Black, Convert.ToSingle(Pic.Width \ 2), Convert.ToSingle(Counter * largeStep * PlateCoor.Scale + PlateCoor.PlateDimens.Top), Convert.ToSingle(Pic.Width), Convert.ToSingle(Counter * largeStep * PlateCoor.Scale + PlateCoor.PlateDimens.Top))
                    Counter += 1
                Next

            ' From the bottom edge the offset is subtracted, so ticks climb upward: metric Counter
            ' 2 at Scale 0.2 puts the 1000 mark 200 px above Bottom.
            Case "BL"
                VScaleG.DrawString("0" & units, VScaleFont, Brushes.Black, 0, PlateCoor.PlateDimens.Bottom - VScaleFont.Height)
                VScaleG.DrawLine(Pens.Black, 0, PlateCoor.PlateDimens.Bottom, Pic.Width, PlateCoor.PlateDimens.Bottom)
                Dim lengthCount As Integer = Round(PlateCoor.PlateDimens.Height / PlateCoor.Scale)


                'draw small ticks.
                For j = 0 To lengthCount Step Round(smallStep)
                    VScaleG.DrawLine(Pens.Black, Convert.ToSingle(Pic.Width / 4 * 3), Convert.ToSingle(PlateCoor.PlateDimens.Bottom - smallStep * Counter * PlateCoor.Scale), Convert.ToSingle(Pic.Width), Convert.ToSingle(PlateCoor.PlateDimens.Bottom - smallStep * Counter * PlateCoor.Scale))
                    Counter += 1
                Next

                Counter = 0
                For k = 0 To lengthCount Step Round(largeStep)
                    ' Unlike the top cases, the font height is subtracted inside the conversion,
                    ' but the label still ends up one font height above its tick.
                    VScaleG.DrawString(FormParent.Measure_Display(Counter * largeStep) & units, VScaleFont, Brushes.Black, 0, Convert.ToSingle(PlateCoor.PlateDimens.Bottom - (Counter * largeStep * PlateCoor.Scale) - VScaleFont.Height))
                    VScaleG.DrawLine(Pens.Black, Convert.ToSingle(Pic.Width / 2.0), Convert.ToSingle(PlateCoor.PlateDimens.Bottom - (Counter * largeStep * PlateCoor.Scale)), Convert.ToSingle(Pic.Width), Convert.ToSingle(PlateCoor.PlateDimens.Bottom - (Counter * largeStep * PlateCoor.Scale)))
                    Counter += 1
                Next

            Case "BR"
                VScaleG.DrawString("0" & units, VScaleFont, Brushes.Black, 0, PlateCoor.PlateDimens.Bottom - VScaleFont.Height)
                VScaleG.DrawLine(Pens.Black, 0, PlateCoor.PlateDimens.Bottom, Pic.Height, PlateCoor.PlateDimens.Bottom)
                Dim lengthCount As Integer = Round(PlateCoor.PlateDimens.Height / PlateCoor.Scale)


                'draw small ticks.
                For j = 0 To lengthCount Step Round(smallStep)
                    VScaleG.DrawLine(Pens.Black, Convert.ToSingle(Pic.Width / 4 * 3), Convert.ToSingle(PlateCoor.PlateDimens.Bottom - smallStep * Counter * PlateCoor.Scale), Convert.ToSingle(Pic.Width), Convert.ToSingle(PlateCoor.PlateDimens.Bottom - smallStep * Counter * PlateCoor.Scale))
                    Counter += 1
                Next

                Counter = 0
                For k = 0 To lengthCount Step Round(largeStep)
                    VScaleG.DrawString(FormParent.Measure_Display(Counter * largeStep) & units, VScaleFont, Brushes.Black, 0, Convert.ToSingle(PlateCoor.PlateDimens.Bottom - (Counter * largeStep * PlateCoor.Scale) - VScaleFont.Height))
                    VScaleG.DrawLine(Pens.Black, Convert.ToSingle(Pic.Width / 2), Convert.ToSingle(PlateCoor.PlateDimens.Bottom - (Counter * largeStep * PlateCoor.Scale)), Convert.ToSingle(Pic.Width), Convert.ToSingle(PlateCoor.PlateDimens.Bottom - (Counter * largeStep * PlateCoor.Scale)))
                    Counter += 1
                Next

        End Select

        ' As with the horizontal ruler, the clone outlives VScaleBMP, which is disposed below, and
        ' becomes the box's image.
        VertScaleBMP = DirectCast(VScaleBMP.Clone, Bitmap)
        FormParent.VerScaleBox.Image = VertScaleBMP
        FormParent.VerScaleBox.Update()
        VScaleIsDrawn = True
        VScaleG.Dispose()
        VScaleFont.Dispose()
        VScaleBMP.Dispose()
        GC.Collect()

    End Sub

End Class
