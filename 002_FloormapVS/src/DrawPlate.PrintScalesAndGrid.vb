' Draws the rulers and grid around a plate drawing, and lays out one plate from the second tank.
' PrintVScale, PrintHScale and PrintGrid all read PlateCoor.PlateRef, PlateDimens and Scale. Each
' measures from the corner that PlateRef names: top or bottom for the vertical scale and
' horizontal grid lines, and left or right for the horizontal scale and vertical lines. A distance
' in plate units becomes a drawing position as distance times Scale from that edge, and smallStep
' and largeStep set the tick spacing. DrawSecondaryPlate sets the PlateCoor fields these methods
' read, and DrawVScale moves a blue cursor line over a saved scale bitmap.
Partial Public Class DrawPlate
    Inherits FillGraphicData

    ''' <summary>
    ''' Moves a one-pixel horizontal cursor line. The row drawn at the previous call is repainted
    ''' from the same row of VertScaleBMP, then a blue line is drawn at MouseY and its position
    ''' saved. Example: moving from Y 40 to Y 41 copies row 40 back from the bitmap and draws row 41
    ''' blue. Nothing happens when there is no FormParent or while VScaleIsDrawn is false.
    ''' </summary>
    Public Sub DrawVScale(Pic As PictureBox, MouseY As Integer)
        If FormParent Is Nothing = False Then
            If CommonAttributes.VScaleIsDrawn Then
                Dim G As Graphics = Pic.CreateGraphics()
                Dim F As New Font("Arial", 6, FontStyle.Regular)
                Dim Reg As New Rectangle
                Reg.X = 0
                ' The source and destination rectangles are the same, so the one-pixel strip is
                ' copied back to the place it came from in the bitmap's own coordinates.
                Reg.Y = CommonAttributes.PrevVScalePos
                Reg.Width = Pic.Width
                Reg.Height = 1
                G.DrawImage(CommonAttributes.VertScaleBMP, Reg, Reg, GraphicsUnit.Pixel)
                G.DrawLine(Pens.Blue, 0, MouseY, Pic.Width, MouseY)
                ' Saved so that the next call erases exactly this line before drawing the new one.
                CommonAttributes.PrevVScalePos = MouseY
                F.Dispose()
                G.Dispose()
                GC.Collect()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws a vertical ruler inside rect that spans the plate's height. Short ticks cover the
    ''' right quarter every smallStep units, and longer ticks cover the right half every largeStep
    ''' units. Each long tick is labelled with Measure_Display plus the units suffix. TL and TR
    ''' count down from PlateDimens.Top, and BL and BR count up from PlateDimens.Bottom. Any other
    ''' PlateRef draws only the right edge line.
    ''' </summary>
    Public Sub PrintVScale(rect As Rectangle, g As Graphics)
        Dim x As Integer = 0
        Dim f As New Font("Arial", 6, FontStyle.Regular)
        Dim p As Pen = New Pen(Color.Black, -1)
        Dim TankDatum As String
        TankDatum = PlateCoor.PlateRef
        g.DrawLine(p, rect.Right, PlateCoor.PlateDimens.Top, rect.Right, PlateCoor.PlateDimens.Bottom)
        ' Called before any tick is drawn; the loops below read units, smallStep and largeStep.
        Toggle_Units()
        Select Case TankDatum
            Case Is = "TL"
                g.DrawLine(p, rect.Left, PlateCoor.PlateDimens.Top, rect.Left + rect.Width, PlateCoor.PlateDimens.Top)
                ' The loop limit is the plate height in units (drawing height divided by Scale),
                ' converted to Integer. Example: Height 500 and Scale 2.5 give 200, so with
                ' smallStep 10 the counter x runs 0 to 20 and ticks fall at Top+0, Top+25, and so
                ' on up to Top+500.
                For i As Integer = 0 To PlateCoor.PlateDimens.Height / PlateCoor.Scale Step smallStep
                    g.DrawLine(p, rect.Left + ((rect.Width \ 4) * 3), Convert.ToInt32(smallStep * x * PlateCoor.Scale + PlateCoor.PlateDimens.Top), rect.Left + rect.Width, Convert.ToInt32(smallStep * x * PlateCoor.Scale + PlateCoor.PlateDimens.Top))
                    x += 1
                Next
                For j As Integer = 0 To PlateCoor.PlateDimens.Height / PlateCoor.Scale Step largeStep
                    ' The label's Y is the tick position minus the font height, so the text sits
                    ' just above its tick. X starts 10 left of rect, so the text reaches into the
                    ' margin.
                    g.DrawString(FormParent.Measure_Display(j, 0) & units, f, Brushes.Black, rect.Left - 10, Convert.ToInt32(j * PlateCoor.Scale + PlateCoor.PlateDimens.Top) - f.Height)
                    g.DrawLine(p, rect.Left + (rect.Width \ 2), Convert.ToInt32(j * PlateCoor.Scale + PlateCoor.PlateDimens.Top), rect.Left + rect.Width, Convert.ToInt32(j * PlateCoor.Scale + PlateCoor.PlateDimens.Top))
                Next
            Case Is = "TR"
                g.DrawLine(p, rect.Left, PlateCoor.PlateDimens.Top, rect.Left + rect.Width, PlateCoor.PlateDimens.Top)
                For i As Integer = 0 To PlateCoor.PlateDimens.Height / PlateCoor.Scale Step smallStep
                    g.DrawLine(p, rect.Left + ((rect.Width \ 4) * 3), Convert.ToInt32(smallStep * x * PlateCoor.Scale + PlateCoor.PlateDimens.Top), rect.Left + rect.Width, Convert.ToInt32(smallStep * x * PlateCoor.Scale + PlateCoor.PlateDimens.Top))
                    x += 1
                Next
                For j As Integer = 0 To PlateCoor.PlateDimens.Height / PlateCoor.Scale Step largeStep
                    g.DrawString(FormParent.Measure_Display(j, 0) & units, f, Brushes.Black, rect.Left - 10, Convert.ToInt32(j * PlateCoor.Scale + PlateCoor.PlateDimens.Top) - f.Height)
                    g.DrawLine(p, rect.Left + (rect.Width \ 2), Convert.ToInt32(j * PlateCoor.Scale + PlateCoor.PlateDimens.Top), rect.Left + rect.Width, Convert.ToInt32(j * PlateCoor.Scale + PlateCoor.PlateDimens.Top))
                Next
            Case Is = "BL"
                g.DrawLine(p, rect.Left, PlateCoor.PlateDimens.Bottom, rect.Left + rect.Width, PlateCoor.PlateDimens.Bottom)
                ' From a bottom datum the tick offsets are subtracted from Bottom, so the scale
                ' grows upward. With the numbers above, ticks fall at Bottom, Bottom-25, and so on
                ' up to Bottom-500.
                For i As Integer = 0 To PlateCoor.PlateDimens.Height / PlateCoor.Scale Step smallStep
                    g.DrawLine(p, rect.Left + Convert.ToInt32(rect.Width / 4 * 3), Convert.ToInt32(PlateCoor.PlateDimens.Bottom - smallStep * x * PlateCoor.Scale), rect.Left + rect.Width, Convert.ToInt32(PlateCoor.PlateDimens.Bottom - smallStep * x * PlateCoor.Scale))
                    x += 1
                Next
                For j As Integer = 0 To PlateCoor.PlateDimens.Height / PlateCoor.Scale Step largeStep
                    ' The font height is subtracted before the value is converted to Integer,
                    ' which places the label just above its tick as in the top-datum cases.
                    g.DrawString(FormParent.Measure_Display(j, 0) & units, f, Brushes.Black, rect.Left - 10, Convert.ToInt32(PlateCoor.PlateDimens.Bottom - j * PlateCoor.Scale - f.Height))
                    g.DrawLine(p, rect.Left + Convert.ToInt32(rect.Width / 2), Convert.ToInt32(PlateCoor.PlateDimens.Bottom - j * PlateCoor.Scale), rect.Left + rect.Width, Convert.ToInt32(PlateCoor.PlateDimens.Bottom - j * PlateCoor.Scale))
                Next
            Case Is = "BR"
                g.DrawLine(p, rect.Left, PlateCoor.PlateDimens.Bottom, rect.Left + rect.Width, PlateCoor.PlateDimens.Bottom)
                For i As Integer = 0 To PlateCoor.PlateDimens.Height / PlateCoor.Scale Step smallStep
                    g.DrawLine(p, rect.Left + Convert.ToInt32(rect.Width / 4 * 3), Convert.ToInt32(PlateCoor.PlateDimens.Bottom - smallStep * x * PlateCoor.Scale), rect.Left + rect.Width, Convert.ToInt32(PlateCoor.PlateDimens.Bottom - smallStep * x * PlateCoor.Scale))
                    x += 1
                Next
                For j As Integer = 0 To PlateCoor.PlateDimens.Height / PlateCoor.Scale Step largeStep
                    g.DrawString(FormParent.Measure_Display(j, 0) & units, f, Brushes.Black, rect.Left - 10, Convert.ToInt32(PlateCoor.PlateDimens.Bottom - j * PlateCoor.Scale - f.Height))
                    g.DrawLine(p, rect.Left + Convert.ToInt32(rect.Width / 2), Convert.ToInt32(PlateCoor.PlateDimens.Bottom - j * PlateCoor.Scale), rect.Left + rect.Width, Convert.ToInt32(PlateCoor.PlateDimens.Bottom - j * PlateCoor.Scale))
                Next
        End Select
        ' Clears any world transform on g, so a transform set by the caller does not apply to
        ' later drawing on the same Graphics.
        g.ResetTransform()
        p.Dispose()
        f.Dispose()
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Draws a horizontal ruler inside rect across the plate's width. It draws a line on rect's
    ''' bottom edge and a "0" label with a full-height mark at the datum edge. Short ticks cover the
    ''' bottom quarter every smallStep units, and labelled half-height ticks fall every largeStep
    ''' units. BL and TL count rightward from PlateDimens.Left, and BR and TR count leftward from
    ''' PlateDimens.Right.
    ''' </summary>
    Public Sub PrintHScale(rect As Rectangle, g As Graphics)
        Dim f As New Font("Arial", 6, FontStyle.Regular)
        Dim p As Pen = New Pen(Color.Black, -1)
        Dim TankDatum As String = PlateCoor.PlateRef
        g.DrawLine(p, PlateCoor.PlateDimens.Left, rect.Bottom, PlateCoor.PlateDimens.Right, rect.Bottom)
        Toggle_Units()
        Dim i As Integer = 0
        Select Case TankDatum
            Case Is = "BL"
                ' Labels start a quarter of the way down rect, above the point where the
                ' half-height long ticks begin.
                g.DrawString("0" & units, f, Brushes.Black, PlateCoor.PlateDimens.Left, rect.Top + (rect.Height * 0.25))
                g.DrawLine(p, PlateCoor.PlateDimens.Left, rect.Top + 0, PlateCoor.PlateDimens.Left, rect.Top + rect.Height)
                For j As Integer = 0 To PlateCoor.PlateDimens.Width / PlateCoor.Scale Step smallStep
                    ' The tick position is stored in x, which both ends of the line use. Example:
                    ' smallStep 10, Scale 2.5 and Left 50 give x = 50, 75, 100 for i = 0, 1, 2.
                    x = Convert.ToSingle(smallStep * i * PlateCoor.Scale + PlateCoor.PlateDimens.Left)
                    g.DrawLine(p, x, rect.Top + Convert.ToInt32(rect.Height / 4 * 3), x, rect.Top + rect.Height)
                    i += 1
                Next
                ' The limit is the plate width in units, so the last long tick lands at or just
                ' inside PlateDimens.Right.
                For k As Integer = 0 To PlateCoor.PlateDimens.Width / PlateCoor.Scale Step largeStep
                    x = Convert.ToSingle((k * PlateCoor.Scale + PlateCoor.PlateDimens.Left))
                    g.DrawLine(p, x, rect.Top + Convert.ToInt32(rect.Height / 2), x, rect.Top + rect.Height)
                    g.DrawString(FormParent.Measure_Display(k, 0) & units, f, Brushes.Black, x, rect.Top + (rect.Height * 0.25))
                Next
            Case Is = "BR"
                g.DrawString("0" & units, f, Brushes.Black, PlateCoor.PlateDimens.Right, rect.Top + (rect.Height * 0.25))
                g.DrawLine(p, PlateCoor.PlateDimens.Right, rect.Top, PlateCoor.PlateDimens.Right, rect.Top + rect.Height)
                For j As Integer = 0 To PlateCoor.PlateDimens.Width / PlateCoor.Scale Step smallStep
                    ' Offsets are subtracted from Right, so the scale runs leftward from the
                    ' right-hand datum.
                    x = Convert.ToSingle(PlateCoor.PlateDimens.Right - smallStep * i * PlateCoor.Scale)
                    g.DrawLine(p, x, rect.Top + Convert.ToInt32(rect.Height / 4 * 3), x, rect.Top + rect.Height)
                    i += 1
                Next
                For k As Integer = 0 To PlateCoor.PlateDimens.Width / PlateCoor.Scale Step largeStep
                    x = Convert.ToSingle((PlateCoor.PlateDimens.Right - k * PlateCoor.Scale))
                    g.DrawLine(p, x, rect.Top + Convert.ToInt32(rect.Height / 2), x, rect.Top + rect.Height)
                    g.DrawString(FormParent.Measure_Display(k, 0) & units, f, Brushes.Black, x, rect.Top + (rect.Height * 0.25))
                Next
            Case Is = "TR"
                g.DrawString("0" & units, f, Brushes.Black, PlateCoor.PlateDimens.Right, rect.Top + (rect.Height * 0.25))
                g.DrawLine(p, PlateCoor.PlateDimens.Right, rect.Top, PlateCoor.PlateDimens.Right, rect.Top + rect.Height)
                For j As Integer = 0 To PlateCoor.PlateDimens.Width / PlateCoor.Scale Step smallStep
                    x = Convert.ToSingle(PlateCoor.PlateDimens.Right - smallStep * i * PlateCoor.Scale)
                    g.DrawLine(p, x, rect.Top + Convert.ToInt32(rect.Height / 4 * 3), x, rect.Top + rect.Height)
                    i += 1
                Next
                For k As Integer = 0 To PlateCoor.PlateDimens.Width / PlateCoor.Scale Step largeStep
                    x = Convert.ToSingle((PlateCoor.PlateDimens.Right - k * PlateCoor.Scale))
                    g.DrawLine(p, x, rect.Top + Convert.ToInt32(rect.Height / 2), x, rect.Top + rect.Height)
                    g.DrawString(FormParent.Measure_Display(k, 0) & units, f, Brushes.Black, x, rect.Top + (rect.Height * 0.25))
                Next
            Case Is = "TL"
                g.DrawString("0" & units, f, Brushes.Black, PlateCoor.PlateDimens.Left, rect.Top + (rect.Height * 0.25))
                g.DrawLine(p, PlateCoor.PlateDimens.Left, rect.Top, PlateCoor.PlateDimens.Left, rect.Top + rect.Height)
                For j As Integer = 0 To PlateCoor.PlateDimens.Width / PlateCoor.Scale Step smallStep
                    x = Convert.ToSingle(smallStep * i * PlateCoor.Scale + PlateCoor.PlateDimens.Left)
                    g.DrawLine(p, x, rect.Top + Convert.ToInt32(rect.Height / 4 * 3), x, rect.Top + rect.Height)
                    i += 1
                Next
                For k As Integer = 0 To PlateCoor.PlateDimens.Width / PlateCoor.Scale Step largeStep
                    x = Convert.ToSingle((k * PlateCoor.Scale + PlateCoor.PlateDimens.Left))
                    g.DrawLine(p, x, rect.Top + Convert.ToInt32(rect.Height / 2), x, rect.Top + rect.Height)
                    g.DrawString(FormParent.Measure_Display(k, 0) & units, f, Brushes.Black, x, rect.Top + (rect.Height * 0.25))
                Next
        End Select
        p.Dispose()
        f.Dispose()
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Draws grid lines every largeStep units, each spanning the whole of rect. Horizontal lines
    ''' come first, from the top or bottom datum, then vertical lines from the left or right datum.
    ''' Unlike the scale methods it does not call Toggle_Units, so it uses whatever largeStep holds
    ''' when called.
    ''' </summary>
    Public Sub PrintGrid(rect As RectangleF, g As Graphics)
        Dim i As Integer = 0
        Dim p As Pen = New Pen(Color.Black, -1)
        Dim TankDatum As String = PlateCoor.PlateRef
        Select Case TankDatum
            Case Is = "TL"
                ' The limit is the plate height in units. With Height 500, Scale 2.5 and largeStep
                ' 50, i runs 0 to 4 and lines fall at Top+0, 125, 250, 375 and 500.
                For j As Integer = 0 To PlateCoor.PlateDimens.Height / PlateCoor.Scale Step largeStep
                    g.DrawLine(p, rect.Left, Convert.ToInt32(largeStep * i * PlateCoor.Scale + PlateCoor.PlateDimens.Top), rect.Right, Convert.ToInt32(largeStep * i * PlateCoor.Scale + PlateCoor.PlateDimens.Top))
                    i += 1
                Next
            Case Is = "TR"
                For j As Integer = 0 To PlateCoor.PlateDimens.Height / PlateCoor.Scale Step largeStep
                    g.DrawLine(p, rect.Left, Convert.ToInt32(largeStep * i * PlateCoor.Scale + PlateCoor.PlateDimens.Top), rect.Right, Convert.ToInt32(largeStep * i * PlateCoor.Scale + PlateCoor.PlateDimens.Top))
                    i += 1
                Next
            Case Is = "BL"
                For j As Integer = 0 To PlateCoor.PlateDimens.Height / PlateCoor.Scale Step largeStep
                    ' From a bottom datum the lines step upward from Bottom by largeStep times
                    ' Scale.
                    g.DrawLine(p, rect.Left, Convert.ToInt32(PlateCoor.PlateDimens.Bottom - largeStep * i * PlateCoor.Scale), rect.Right, Convert.ToInt32(PlateCoor.PlateDimens.Bottom - largeStep * i * PlateCoor.Scale))
                    i += 1
                Next
            Case Is = "BR"
                For j As Integer = 0 To PlateCoor.PlateDimens.Height / PlateCoor.Scale Step largeStep
                    g.DrawLine(p, rect.Left, Convert.ToInt32(PlateCoor.PlateDimens.Bottom - largeStep * i * PlateCoor.Scale), rect.Right, Convert.ToInt32(PlateCoor.PlateDimens.Bottom - largeStep * i * PlateCoor.Scale))
                    i += 1
                Next
        End Select

        ' The counter is reset because the vertical pass reuses i as its line index.
        i = 0
        Select Case TankDatum
            Case Is = "BL"
                ' Vertical lines are bounded by the plate width rather than its height.
                For j As Integer = 0 To PlateCoor.PlateDimens.Width / PlateCoor.Scale Step largeStep
                    x = Convert.ToSingle(largeStep * i * PlateCoor.Scale + PlateCoor.PlateDimens.Left)
                    g.DrawLine(p, x, rect.Top, x, rect.Bottom)
                    i += 1
                Next
            Case Is = "BR"
                For j As Integer = 0 To PlateCoor.PlateDimens.Width / PlateCoor.Scale Step largeStep
                    x = Convert.ToSingle(PlateCoor.PlateDimens.Right - largeStep * i * PlateCoor.Scale)
                    g.DrawLine(p, x, rect.Top, x, rect.Bottom)
                    i += 1
                Next
            Case Is = "TR"
                For j As Integer = 0 To PlateCoor.PlateDimens.Width / PlateCoor.Scale Step largeStep
                    x = Convert.ToSingle(PlateCoor.PlateDimens.Right - largeStep * i * PlateCoor.Scale)
                    g.DrawLine(p, x, rect.Top, x, rect.Bottom)
                    i += 1
                Next
            Case Is = "TL"
                g.DrawLine(p, PlateCoor.PlateDimens.Left, rect.Top, PlateCoor.PlateDimens.Left, rect.Top + rect.Height)
                For j As Integer = 0 To PlateCoor.PlateDimens.Width / PlateCoor.Scale Step largeStep
                    x = Convert.ToSingle(largeStep * i * PlateCoor.Scale + PlateCoor.PlateDimens.Left)
                    g.DrawLine(p, x, rect.Top, x, rect.Bottom)
                    i += 1
                Next
        End Select
        p.Dispose()
        GC.Collect()
    End Sub

    Public Sub DrawSecondaryPlate(Row As Integer, Plate As Integer, Ctrl As Control, Scale As Double)
        '*********************************************************************************
        '* Description:- Draws specified plate in second tank.
        '* Parameters:- Row: Row to be considered
        '*              Plate: Plate to be considered
        '*********************************************************************************
        PlateCoor.Row = Row
        PlateCoor.Plate = Plate
        ' Scale is divided by 10 before use, so a Scale of 25 reaches SetScaleHor or SetScaleVert
        ' as 2.5.
        Scale = Scale / 10
        ' Row and Plate are 1-based. Values below 1 are raised to 1 in PlateCoor, so the
        ' orientation lookup uses index 0 at least.
        If PlateCoor.Row < 1 Then PlateCoor.Row = 1
        If PlateCoor.Plate < 1 Then PlateCoor.Plate = 1
        ' Plates marked "H" are scaled by SetScaleHor and all others by SetScaleVert, each given
        ' the plate length, the divided scale and zero-based indices.
        If SecTank.Row(PlateCoor.Row - 1).Plates(PlateCoor.Plate - 1).PlateOrientation = "H" Then
            SetScaleHor(Ctrl, SecTank.Row(Row - 1).Plates(Plate - 1).PlateLength, Scale, PlateCoor.Row - 1, PlateCoor.Plate - 1)
        Else
            SetScaleVert(Ctrl, SecTank.Row(Row - 1).Plates(Plate - 1).PlateLength, Scale, PlateCoor.Row - 1, PlateCoor.Plate - 1)
        End If
        PlateCoor.PlateWidth = SecTank.Row(Row - 1).Plates(Plate - 1).PlateWidth
        PlateCoor.PlateLen = SecTank.Row(Row - 1).Plates(Plate - 1).PlateLength
        ' Upper-cased so that the Select Case checks on "TL", "TR", "BL" and "BR" in the print
        ' methods match whatever case was stored.
        PlateCoor.PlateRef = SecTank.Row(Row - 1).Plates(Plate - 1).TankDatum.ToUpper
        PlateCoor.PlateOrient = SecTank.Row(Row - 1).Plates(Plate - 1).PlateOrientation.ToUpper
        ' Plate coordinates are filled after the width, length, datum and orientation fields above
        ' have been set from the tank data.
        SecondaryFillplateCoordinates(Ctrl)
        Try
            SecondaryFillTrackCoordinates(Row, Plate)
        Catch ex As Exception
            ' If the track coordinates cannot be filled, Track is left as a one-element array
            ' instead of passing the error on.
            ReDim PlateCoor.Track(0)
        End Try
        Try
            ' DefNo is the last index of this plate's Track array. Any exception in this block,
            ' for example when Track is missing, is swallowed and drawing continues.
            Dim DefNo As Integer = SecTank.Row(Row - 1).Plates(Plate - 1).Track.Length - 1
            SecondaryFillDefectCoordinates(Row, Plate, DefNo)
        Catch ex As Exception
        End Try
        DrawPlate(Ctrl, True)
        ' PlateCoor is assigned to SecPlate only after DrawPlate runs, so SecPlate holds the state
        ' that the drawing used.
        SecPlate = PlateCoor
    End Sub
End Class
