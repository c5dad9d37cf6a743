' Turns a plate's vacuum records from TankData.Tank into on-screen strips along the plate's edges,
' then prints the plate with those strips, their numbers and two direction arrows. SetCoorVac
' reads the plate's bounds (PlateDimens) and its reference corner (PlateRef) from
' SinglePlateStruct.PlateCoor. It looks up the plate through Common.CommonAtt's current vacuum row
' and plate, and writes one rectangle per vacuum into PlateCoor.Vacs. PrintVacPlate takes its row
' and plate as parameters, gets rectangles from PrintCoorVac and reads PlateOrient to place labels
' and arrows. Option Strict Off lets the label arithmetic assign Double results straight to
' Integer variables.
Option Strict Off
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D

Partial Public Class DrawPlate
    Inherits FillGraphicData

    ''' <summary>
    ''' For each vacuum on the current plate, builds an edge-hugging rectangle. Its position along
    ''' the edge is measured from the plate corner named by PlateRef, so the same X1/X2 or Y1/Y2
    ''' values mirror when the reference corner changes side. PlateDimens and PlateRef must already
    ''' be set. Row and plate indices in Common.CommonAtt are 1-based, hence the "- 1" on every
    ''' lookup.
    ''' </summary>
    Public Sub SetCoorVac()
        Dim tS As Integer
        Dim tL As Integer
        Dim tB As Integer
        Dim tR As Integer
        ' Thickness in pixels of every strip, measured inward from the edge it sits on.
        Dim w As Integer = 20
        Dim VacCount As Integer

        ' Upper bound, not count. An empty Vacuum array gives -1, so the ReDim yields an empty
        ' array and the loop body never runs.
        VacCount = TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum.Length - 1
        ' ReDim without Preserve drops any earlier rectangles. A vacuum whose PlateRef or Side
        ' matches no case below keeps an all-zero rectangle.
        ReDim SinglePlateStruct.PlateCoor.Vacs(VacCount)

        ' Cached plate edges; every strip position below is an offset from one of these four
        ' values.
        tS = SinglePlateStruct.PlateCoor.PlateDimens.Top
        tL = SinglePlateStruct.PlateCoor.PlateDimens.Left
        tR = SinglePlateStruct.PlateCoor.PlateDimens.Right
        tB = SinglePlateStruct.PlateCoor.PlateDimens.Bottom

        With SinglePlateStruct.PlateCoor
            For i As Integer = 0 To VacCount
                ' The reference corner decides the measuring direction. A left corner ("BL", "TL")
                ' measures X rightward from tL. A right corner ("BR", "TR") measures leftward from
                ' tR. A bottom corner ("BL", "BR") measures Y upward from tB. A top corner ("TL",
                ' "TR") measures downward from tS.
                Select Case .PlateRef
                    Case "BL" 'Bottom Left corner of Plate is left of OI
                        ' Side picks the edge. Top and bottom strips take their span from X1..X2
                        ' and a fixed height w. Right and left strips take Y1..Y2 and a fixed
                        ' width w.
                        Select Case TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Side
                            Case 1 '1=Top
                                ' Example: tL = 100, DistanceToVacValues(X1) = 30 and (X2) = 80
                                ' give X = 130 and width 50. The strip covers 30..80 along the top
                                ' edge, counted from the left.
                                .Vacs(i).Rect.X = tL + DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).X1)
                                .Vacs(i).Rect.Y = tS
                                .Vacs(i).Rect.Width = DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).X2) - DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).X1)
                                .Vacs(i).Rect.Height = w
                            Case 2 '2=Right
                                .Vacs(i).Rect.X = tR - w
                                ' Measured up from the bottom, the strip's top is at the far end
                                ' Y2. With tB = 400, Y1 → 10 and Y2 → 60, Y = 340 and height 50,
                                ' so it covers 340..390.
                                .Vacs(i).Rect.Y = tB - DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y2)
                                .Vacs(i).Rect.Width = w
                                ' Height is the mapped Y2 minus mapped Y1, so Y2 must map to at
                                ' least Y1's value or the height goes negative.
                                .Vacs(i).Rect.Height = DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y2) - DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y1)
                            Case 3 '3=Bottom
                                .Vacs(i).Rect.X = tL + DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).X1)
                                ' Bottom strips sit inside the plate: their top edge is w above
                                ' tB.
                                .Vacs(i).Rect.Y = tB - w
                                .Vacs(i).Rect.Width = DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).X2) - DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).X1)
                                .Vacs(i).Rect.Height = w
                            Case 4 '4=Left
                                .Vacs(i).Rect.X = tL
                                .Vacs(i).Rect.Y = tB - DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y2)
                                .Vacs(i).Rect.Width = w
                                .Vacs(i).Rect.Height = DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y2) - DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y1)
                        End Select

                    ' Bottom-right reference: horizontal spans are measured leftward from tR, and
                    ' vertical spans upward from tB as for "BL".
                    Case "BR"
                        Select Case TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Side
                            Case 1 '1=Top
                                ' Measuring from the right, the strip's left edge is at the far
                                ' end X2. With tR = 500, X1 → 30 and X2 → 80, X = 420 and width
                                ' 50, so it covers 420..470, i.e. 30..80 in from the right.
                                .Vacs(i).Rect.X = tR - DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).X2)
                                .Vacs(i).Rect.Y = tS
                                .Vacs(i).Rect.Width = DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).X2) - DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).X1)
                                .Vacs(i).Rect.Height = w
                            Case 2 '2=Right
                                .Vacs(i).Rect.X = tR - w
                                .Vacs(i).Rect.Y = tB - DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y2)
                                .Vacs(i).Rect.Width = w
                                .Vacs(i).Rect.Height = DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y2) - DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y1)
                            Case 3 '3=Bottom
                                .Vacs(i).Rect.X = tR - DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).X2)
                                .Vacs(i).Rect.Y = tB - w
                                .Vacs(i).Rect.Width = DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).X2) - DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).X1)
                                .Vacs(i).Rect.Height = w
                            Case 4 '4=Left
                                .Vacs(i).Rect.X = tL
                                .Vacs(i).Rect.Y = tB - DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y2)
                                .Vacs(i).Rect.Width = w
                                .Vacs(i).Rect.Height = DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y2) - DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y1)
                        End Select

                    ' Top-right reference: horizontal spans run leftward from tR as for "BR", and
                    ' vertical spans run downward from tS.
                    Case "TR"
                        Select Case TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Side
                            Case 1 '1=Top
                                .Vacs(i).Rect.X = tR - DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).X2)
                                .Vacs(i).Rect.Y = tS
                                .Vacs(i).Rect.Width = DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).X2) - DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).X1)
                                .Vacs(i).Rect.Height = w
                            Case 2 '2=Right
                                .Vacs(i).Rect.X = tR - w
                                ' Measured down from the top, the near end Y1 is the strip's top.
                                ' With tS = 50, Y1 → 10 and Y2 → 60, Y = 60 and height 50.
                                .Vacs(i).Rect.Y = tS + DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y1)
                                .Vacs(i).Rect.Width = w
                                .Vacs(i).Rect.Height = DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y2) - DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y1)
                            Case 3 '3=Bottom
                                .Vacs(i).Rect.X = tR - DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).X2)
                                .Vacs(i).Rect.Y = tB - w
                                .Vacs(i).Rect.Width = DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).X2) - DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).X1)
                                .Vacs(i).Rect.Height = w
                            Case 4 '4=Left
                                .Vacs(i).Rect.X = tL
                                .Vacs(i).Rect.Y = tS + DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y1)
                                .Vacs(i).Rect.Width = w
                                .Vacs(i).Rect.Height = DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y2) - DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y1)
                        End Select

                    ' Top-left reference: X measured rightward from tL as for "BL", and Y downward
                    ' from tS as for "TR".
                    Case "TL"
                        Select Case TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Side
                            Case 1 '1=Top
                                .Vacs(i).Rect.X = tL + DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).X1)
                                .Vacs(i).Rect.Y = tS
                                .Vacs(i).Rect.Width = DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).X2) - DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).X1)
                                .Vacs(i).Rect.Height = w
                            Case 2 '2=Right
                                .Vacs(i).Rect.X = tR - w
                                .Vacs(i).Rect.Y = tS + DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y1)
                                .Vacs(i).Rect.Width = w
                                .Vacs(i).Rect.Height = DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y2) - DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y1)
                            Case 3 '3=Bottom
                                .Vacs(i).Rect.X = tL + DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).X1)
                                .Vacs(i).Rect.Y = tB - w
                                .Vacs(i).Rect.Width = DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).X2) - DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).X1)
                                .Vacs(i).Rect.Height = w
                            Case 4 '4=Left
                                .Vacs(i).Rect.X = tL
                                .Vacs(i).Rect.Y = tS + DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y1)
                                .Vacs(i).Rect.Width = w
                                .Vacs(i).Rect.Height = DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y2) - DistanceToVacValues(TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(i).Y1)
                        End Select

                End Select

            Next i


        End With

    End Sub
    ''' <summary>
    ''' Paints the plate onto g: white background, reference marker, filled and outlined plate, red
    ''' vacuum strips with numbers, then North/East arrows. The arrows are placed using offsetX and
    ''' the control's height. Any exception during the vacuum and arrow drawing is swallowed,
    ''' leaving whatever was already drawn.
    ''' </summary>
    Public Sub PrintVacPlate(Ctrl As Control, g As Graphics, row As Integer, plate As Integer, offsetX As Integer)
        Dim ColClass As New ColourClass
        ' The bitmap is never drawn on; only its Height (the control's height) is used to place
        ' the arrows in the "H" case.
        Dim bm As New Bitmap(Ctrl.Width, Ctrl.Height)
        Dim f As New Font("Arial", 8, FontStyle.Bold)
        Dim tf As New Font("Arial", 5, FontStyle.Bold)
        Dim i, c, nv As Integer
        Dim tB, tL As Integer
        Dim s As Integer
        Dim bSide, tSide As Pen

        g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
        g.SmoothingMode = SmoothingMode.HighQuality
        g.Clear(Color.White)

        ' The background, reference marker and plate body are drawn before the Try, so they appear
        ' even if the vacuum lookups fail.
        DrawPlateRefPRINT(g)
        g.FillRectangle(Nb, SinglePlateStruct.PlateCoor.PlateDimens)
        g.DrawRectangle(P, SinglePlateStruct.PlateCoor.PlateDimens.X, SinglePlateStruct.PlateCoor.PlateDimens.Y, SinglePlateStruct.PlateCoor.PlateDimens.Width, SinglePlateStruct.PlateCoor.PlateDimens.Height)
        Try

            ' If the row, plate or Vacuum lookup throws, nv stays 0 and the loop below draws
            ' nothing.
            Try
                nv = TankData.Tank.Row(row - 1).Plates(plate - 1).Vacuum.Length
            Catch ex As Exception
            End Try


            ' The loop reads SinglePlateStruct.PlateCoor.Vacs after this call, so the rectangles
            ' drawn are those this call leaves there for the given row and plate.
            PrintCoorVac(row, plate, -1)
            Dim dp As New DrawPlate

            ' Indexes Vacs with nv taken from TankData. If Vacs holds fewer entries than the plate
            ' has vacuums, the outer Catch ends the drawing at that point.
            For i = 0 To nv - 1
                g.FillRectangle(Brushes.Red, SinglePlateStruct.PlateCoor.Vacs(i).Rect)
                g.DrawRectangle(Pens.Black, SinglePlateStruct.PlateCoor.Vacs(i).Rect)
                Dim m, n As Integer
                ' The final entry (index nv - 1) is drawn but gets no number; every earlier one is
                ' labelled i + 1.
                If i < nv - 1 Then
                    ' we do not print number for additional vacs

                    s = TankData.Tank.Row(row - 1).Plates(plate - 1).Vacuum(i).Side
                    ' For a vertical plate, the label side is rotated one step
                    ' (Top→Right→Bottom→Left→Top), so the number follows the turned edge. The
                    ' rectangle itself is left unchanged.
                    If SinglePlateStruct.PlateCoor.PlateOrient = "V" Then
                        Select Case s
                            Case 1
                                s = 2
                            Case 2
                                s = 3
                            Case 3
                                s = 4
                            Case 4
                                s = 1
                        End Select
                    End If
                    ' calculate vac number position and draw
                    Select Case s
                        ' Each case places the text just outside the strip on that side. f.Height
                        ' serves as the size allowance both across and along the text.
                        Case 1
                            ' Centred above the strip. With X = 130, width 50 and a font height of
                            ' 14, m = 130 + 25 - 7 = 148 and n = Y - 14. Fractional results are
                            ' rounded on assignment to Integer.
                            m = SinglePlateStruct.PlateCoor.Vacs(i).Rect.X + (SinglePlateStruct.PlateCoor.Vacs(i).Rect.Width / 2) - (f.Height / 2)
                            n = SinglePlateStruct.PlateCoor.Vacs(i).Rect.Y - f.Height

                        Case 2
                            ' Half a font height to the right of the strip's right edge,
                            ' vertically centred on the strip.
                            m = SinglePlateStruct.PlateCoor.Vacs(i).Rect.X + SinglePlateStruct.PlateCoor.Vacs(i).Rect.Width + (f.Height / 2)
                            n = SinglePlateStruct.PlateCoor.Vacs(i).Rect.Y + (SinglePlateStruct.PlateCoor.Vacs(i).Rect.Height / 2) - (f.Height / 2)

                        Case 3
                            m = SinglePlateStruct.PlateCoor.Vacs(i).Rect.X + (SinglePlateStruct.PlateCoor.Vacs(i).Rect.Width / 2) - (f.Height / 2)
                            ' Half a font height below the strip's bottom edge, horizontally
                            ' centred like the Top case.
                            n = SinglePlateStruct.PlateCoor.Vacs(i).Rect.Y + (SinglePlateStruct.PlateCoor.Vacs(i).Rect.Height) + (f.Height / 2)

                        Case 4
                            ' Left of the strip by one strip width, which for a side strip is w,
                            ' so the number sits w pixels left of the strip.
                            m = SinglePlateStruct.PlateCoor.Vacs(i).Rect.X - (SinglePlateStruct.PlateCoor.Vacs(i).Rect.Width)
                            n = SinglePlateStruct.PlateCoor.Vacs(i).Rect.Y + (SinglePlateStruct.PlateCoor.Vacs(i).Rect.Height / 2) - (f.Height / 2)
                    End Select
                    ' Numbers are 1-based, so the first vacuum prints as "1".
                    g.DrawString(CStr(i + 1), f, Brushes.Black, m, n)

                End If

            Next

            ' Thick pens with an arrowhead at the end point; the direction of each arrow comes
            ' from the order of its start and end points.
            Dim x1 As New Pen(Color.Red, 12)
            x1.EndCap = LineCap.ArrowAnchor

            Dim y1 As New Pen(Color.Red, 12)
            y1.EndCap = LineCap.ArrowAnchor
            ' A horizontal plate puts the arrows in the bottom corner at offsetX; any other
            ' orientation puts them at the top.
            If SinglePlateStruct.PlateCoor.PlateOrient = "H" Then
                ' plate is horizonal, draw orientation lines to right, vertically
                g.DrawLine(x1, offsetX + 20, bm.Height - 14, offsetX + 20, bm.Height - 64) ' North
                g.DrawLine(y1, offsetX + 14, bm.Height - 20, offsetX + 65, bm.Height - 20) ' East

            Else
                ' Here the line runs from y 14 down to y 64, so the head points downward, with the
                ' East arrow along y 20.
                g.DrawLine(x1, offsetX + 20, 14, offsetX + 20, 64) ' North
                g.DrawLine(y1, offsetX + 14, 20, offsetX + 65, 20) ' East

            End If

            x1.Dispose()
            y1.Dispose()


        Catch ex As Exception

        Finally
            ' The Finally releases the bitmap and both fonts whether or not drawing failed.
            bm.Dispose()
            f.Dispose()
            tf.Dispose()
        End Try
    End Sub

End Class
