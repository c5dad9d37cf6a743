' Draws the text label for one entry of a tank plate's Vacuum list next to that entry's rectangle
' on the floor map. PrintCrackString reads the entry's coordinates, side and caption from TankData
' and builds a four-line label with length, start, end and caption. It then places the label on
' one of four sides of the rectangle, rotating the Graphics for sides 2 and 4. CrackStringSize
' measures the label within the plate's dimensions so the drawing rectangle matches the text.
' Before a call, SinglePlateStruct.PlateCoor must hold the entry's rectangle at index Xloop and
' the plate dimensions, and CrackFont and CrackBrush must be ready.
Partial Public Class DrawPlate
    Inherits FillGraphicData

    ''' <summary>
    ''' Row, Plate and Xloop index the same entry in both TankData and
    ''' SinglePlateStruct.PlateCoor.Vacs, so the two collections must be kept in step. An entry
    ''' whose span is zero or negative draws nothing.
    ''' </summary>
    Public Sub PrintCrackString(g As Graphics, Xloop As Integer, Row As Integer, Plate As Integer)
        Dim CrackStrPrint As String = ""
        Dim SingleCrackFontRect As RectangleF = New RectangleF()
        Dim CrakStrFrmt As StringFormat = New StringFormat()
        Dim FrmtPlateDirect As StringFormat = New StringFormat(StringFormatFlags.DirectionVertical)
        Dim SideIndex As Integer

        ' Side picks both the label text and its placement. Sides 1 and 3 report the X range,
        ' sides 2 and 4 the Y range, and any other value leaves the label empty and draws nothing.
        SideIndex = TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Side
        'Set all related string format
        CrakStrFrmt.Alignment = StringAlignment.Near

        ' The span is X2 - X1, or Y2 - Y1 when the X values are equal. For example, X1 = X2 = 40
        ' with Y1 = 5 and Y2 = 30 gives 25, so the label is drawn; X1 = 30 with X2 = 10 gives -20,
        ' so it is skipped.
        Dim DCalculate As Integer = TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).X2
        DCalculate -= TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).X1
        If (DCalculate = 0) Then DCalculate = TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Y2 - TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Y1
        If (DCalculate > 0) Then
            Select Case SideIndex
                Case 1
                    ' Start is the smaller coordinate and End the larger, but Length is always X2
                    ' - X1 as stored.
                    If (TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).X1 < TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).X2) Then
                        ' In VB, & binds looser than -, so the subtraction runs first. X1 = 10 and
                        ' X2 = 25 give "Length: 15 <unit>", then "Start: 10", "End: 25" and
                        ' "Caption: ..." on separate lines.
                        CrackStrPrint =
                    "Length: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).X2 -
                            TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).X1 &
                            " " & Common.CommonAtt.UnitTxt & vbCrLf &
                    "Start: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).X1 & vbCrLf &
                    "End: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).X2 & vbCrLf &
                    "Caption: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Caption
                    Else
                        CrackStrPrint =
                    "Length: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).X2 -
                            TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).X1 &
                            " " & Common.CommonAtt.UnitTxt & vbCrLf &
                    "Start: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).X2 & vbCrLf &
                    "End: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).X1 & vbCrLf &
                    "Caption: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Caption
                    End If
                Case 3
                    If (TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).X1 < TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).X2) Then
                        CrackStrPrint =
                    "Length: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).X2 -
                            TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).X1 &
                            " " & Common.CommonAtt.UnitTxt & vbCrLf &
                    "Start: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).X1 & vbCrLf &
                    "End: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).X2 & vbCrLf &
                    "Caption: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Caption
                    Else
                        CrackStrPrint =
                    "Length: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).X2 -
                            TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).X1 &
                            " " & Common.CommonAtt.UnitTxt & vbCrLf &
                    "Start: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).X2 & vbCrLf &
                    "End: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).X1 & vbCrLf &
                    "Caption: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Caption
                    End If
                ' Same layout as sides 1 and 3, using the Y coordinates, for the labels drawn
                ' rotated beside the rectangle.
                Case 2
                    If (TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Y1 < TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Y2) Then
                        CrackStrPrint =
                        "Length: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Y2 -
                            TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Y1 &
                            " " & Common.CommonAtt.UnitTxt & vbCrLf &
                        "Start: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Y1 & vbCrLf &
                        "End: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Y2 & vbCrLf &
                        "Caption: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Caption
                    Else
                        CrackStrPrint =
                        "Length: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Y2 -
                            TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Y1 &
                            " " & Common.CommonAtt.UnitTxt & vbCrLf &
                        "Start: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Y2 & vbCrLf &
                        "End: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Y1 & vbCrLf &
                        "Caption: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Caption
                    End If
                Case 4
                    If (TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Y1 < TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Y2) Then
                        CrackStrPrint =
                        "Length: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Y2 -
                            TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Y1 &
                            " " & Common.CommonAtt.UnitTxt & vbCrLf &
                        "Start: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Y1 & vbCrLf &
                        "End: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Y2 & vbCrLf &
                        "Caption: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Caption
                    Else
                        CrackStrPrint =
                        "Length: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Y2 -
                            TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Y1 &
                            " " & Common.CommonAtt.UnitTxt & vbCrLf &
                        "Start: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Y2 & vbCrLf &
                        "End: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Y1 & vbCrLf &
                        "Caption: " & TankData.Tank.Row(Row).Plates(Plate).Vacuum(Xloop).Caption
                    End If
            End Select
            'Find suitable display font rectangle
            Select Case SideIndex
                Case 1
                    ' The measured size becomes the layout rectangle, so the text is laid out in
                    ' exactly the space it needs.
                    Dim LeftSize As SizeF = CrackStringSize(g, CrackStrPrint, CrakStrFrmt)
                    SingleCrackFontRect.Width = LeftSize.Width
                    SingleCrackFontRect.Height = LeftSize.Height
                    SingleCrackFontRect.X = SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect.X
                    ' Side 1 puts the label 4 units below the rectangle's bottom edge,
                    ' left-aligned with its X.
                    SingleCrackFontRect.Y = SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect.Bottom + 4

                    g.DrawString(CrackStrPrint, CrackFont, CrackBrush, SingleCrackFontRect, CrakStrFrmt)
                    ' ResetTransform also clears any transform the caller had set on g, so callers
                    ' cannot rely on one surviving this method.
                    g.ResetTransform()

                Case 2
                    Dim RightSize As SizeF = CrackStringSize(g, CrackStrPrint, CrakStrFrmt)
                    SingleCrackFontRect.Width = RightSize.Width
                    SingleCrackFontRect.Height = RightSize.Height
                    SingleCrackFontRect.X = 0
                    SingleCrackFontRect.Y = 4

                    ' The origin moves to the rectangle's top-left corner, so X = 0 and Y = 4 are
                    ' relative to that corner.
                    g.TranslateTransform(SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect.X, SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect.Top)
                    ' After a +90 rotation, local +X points down the screen and local +Y points
                    ' left. The label therefore reads downward and starts 4 units left of the
                    ' rectangle's left edge.
                    g.RotateTransform(90)

                    g.DrawString(CrackStrPrint, CrackFont, CrackBrush, SingleCrackFontRect, CrakStrFrmt)
                    g.ResetTransform()

                Case 3
                    Dim TopSize As SizeF = CrackStringSize(g, CrackStrPrint, CrakStrFrmt)
                    SingleCrackFontRect.X = SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect.X
                    ' Subtracting the text height keeps the label's bottom 4 units above the
                    ' rectangle's top edge.
                    SingleCrackFontRect.Y = SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect.Top - TopSize.Height - 4
                    SingleCrackFontRect.Width = TopSize.Width
                    SingleCrackFontRect.Height = TopSize.Height
                    g.DrawString(CrackStrPrint, CrackFont, CrackBrush, SingleCrackFontRect, CrakStrFrmt)
                    g.ResetTransform()

                Case 4
                    Dim BottomSize As SizeF = CrackStringSize(g, CrackStrPrint, CrakStrFrmt)
                    ' In the rotated frame, the width runs along the screen's vertical axis, so
                    ' the plate height bounds the line length. The measured width is used as the
                    ' height.
                    SingleCrackFontRect.Width = SinglePlateStruct.PlateCoor.PlateDimens.Height
                    SingleCrackFontRect.Height = BottomSize.Width

                    SingleCrackFontRect.X = 0
                    SingleCrackFontRect.Y = 4

                    ' The origin moves to the rectangle's bottom-right corner.
                    g.TranslateTransform(SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect.Right, SinglePlateStruct.PlateCoor.Vacs(Xloop).Rect.Bottom)
                    ' After a -90 rotation, local +X points up the screen and local +Y points
                    ' right. The label reads upward and starts 4 units right of the rectangle's
                    ' right edge.
                    g.RotateTransform(-90)
                    g.DrawString(CrackStrPrint, CrackFont, CrackBrush, SingleCrackFontRect, CrakStrFrmt)
                    g.ResetTransform()
            End Select
        End If
        ' StringFormat holds a GDI+ resource, so both formats are released before returning,
        ' whether or not anything was drawn.
        CrakStrFrmt.Dispose()
        FrmtPlateDirect.Dispose()
    End Sub
    ''' <summary>
    ''' Measures str with CrackFont and the given format, using the plate's width and height as the
    ''' layout area. Lines wider than the plate wrap, and the returned size is what the caller uses
    ''' for its layout rectangle.
    ''' </summary>
    Private Function CrackStringSize(g As Graphics, str As String, StrFrmt As StringFormat) As SizeF
        Dim StrSize As SizeF = New SizeF()

        Dim SinglePlate As SinglePlateStruct = New SinglePlateStruct()
        Dim RectBoundary As SizeF = New SizeF()

        ' The bound comes from the shared plate coordinates, not from the entry's own rectangle,
        ' so a label may be as wide as the whole plate.
        RectBoundary.Height = SinglePlateStruct.PlateCoor.PlateDimens.Height
        RectBoundary.Width = SinglePlateStruct.PlateCoor.PlateDimens.Width

        ' The layout area controls wrapping. The result depends on g's current units and
        ' resolution, so measuring and drawing must use the same Graphics.
        StrSize = g.MeasureString(str, CrackFont, RectBoundary, StrFrmt)
        Return StrSize
    End Function
End Class
