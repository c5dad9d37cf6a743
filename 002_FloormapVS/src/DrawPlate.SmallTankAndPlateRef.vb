' Renders the small tank overview thumbnail and lays out and annotates a single plate view.
' SmallTankDrawControl takes the zoom layout as GraphicsData.DrawDataSmallTank and draws tracks,
' transitions and plate outlines onto an off-screen bitmap the size of the control. It stores that
' bitmap in Common.CommonAtt.SMALLTANKBMP, and DrawSmallTankPic scales it into PictureBox6's
' background. The remaining methods fill SinglePlateStruct.PlateCoor: the SetScale methods write
' Scale, the Fill methods read it to centre PlateDimens in a control, and the DrawPlateRef methods
' read PlateDimens. So a scale setter must run before a Fill method, and a Fill method before a
' ref drawer, or stale values are used.
Imports System
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class DrawPlate
    Inherits FillGraphicData

    ''' <summary>
    ''' Supplied as the abort delegate that GetThumbnailImage requires; returning False never asks
    ''' for the thumbnail to be cut short.
    ''' </summary>
    Public Function ThumbnailCallback() As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Builds a thumbnail of SMALLTANKBMP at PictureBox6's exact size and shows it as the box's
    ''' background, so SMALLTANKBMP must already hold a bitmap.
    ''' </summary>
    Public Sub DrawSmallTankPic()
        Dim myBitmap As Bitmap = Common.CommonAtt.SMALLTANKBMP
        Dim callb As New Image.GetThumbnailImageAbort(AddressOf ThumbnailCallback)
        Dim myThumbnail As Image
        Forms.FormParent.PictureBox6.SizeMode = PictureBoxSizeMode.CenterImage
        myThumbnail = myBitmap.GetThumbnailImage(Forms.FormParent.PictureBox6.Width, Forms.FormParent.PictureBox6.Height, callb, IntPtr.Zero)
        Dim oldThumbnail As Image = Forms.FormParent.PictureBox6.BackgroundImage
        Forms.FormParent.PictureBox6.BackgroundImage = myThumbnail
        ' The old image is disposed only after the box points at the new one, and the identity
        ' check keeps the image just assigned from being disposed.
        If oldThumbnail IsNot Nothing AndAlso oldThumbnail IsNot myThumbnail Then oldThumbnail.Dispose()
        Forms.FormParent.PictureBox6.Enabled = True
    End Sub
    Public Sub SmallTankDrawControl(ctrl As Control)
        Dim grdata As New GraphicsData
        ' Takes the zoom view's layout as the small-tank data, so the thumbnail shows the same
        ' plate rectangles as the zoom view.
        GraphicsData.DrawDataSmallTank = GraphicsData.DrawDataZoom

        ' The bitmap matches the control's client size; a control with zero width or height makes
        ' the Bitmap constructor throw.
        Dim bm As Bitmap = New Bitmap(ctrl.Width, ctrl.Height)
        Dim grTemp As Graphics
        grTemp = Graphics.FromImage(bm)
        grTemp.Clear(Color.White)
        ' Tracks go down first, so the plate outlines and the red fill of the current plate paint
        ' over any track fills they overlap.
        SmallTankTrackDrawing(True, grTemp, ctrl)
        SmallTankPlateDrawing(grTemp)
        grTemp.Dispose()

        ' The shared bitmap is replaced before DrawSmallTankPic runs because that method reads
        ' SMALLTANKBMP; the previous bitmap is disposed only once the new thumbnail is built.
        Dim oldBm As Bitmap = Common.CommonAtt.SMALLTANKBMP
        Common.CommonAtt.SMALLTANKBMP = bm
        DrawSmallTankPic()
        If oldBm IsNot Nothing AndAlso oldBm IsNot bm Then oldBm.Dispose()
    End Sub
    ''' <summary>
    ''' With checkbox1 True, fills every track rectangle and its NotArr rectangles for plates
    ''' overlapping the control, then every TransArr rectangle of every plate with no visibility
    ''' test; with False it draws nothing.
    ''' </summary>
    Private Sub SmallTankTrackDrawing(checkbox1 As Boolean, gr As Graphics, ctrl As Control)
        Dim L As Integer
        Dim T As Integer
        Dim D As Integer
        If checkbox1 Then
            Dim tempdata As New ColourClass
            Dim grdata As New GraphicsData
            Try
                Dim r As Integer
                Dim q As Integer
                Dim p As Integer
                For r = 0 To GraphicsData.DrawDataSmallTank.Row.Length - 1
                    Try
                        For q = 0 To GraphicsData.DrawDataSmallTank.Row(r).PlateArr.Length - 1
                            ' Keeps plates whose rectangle overlaps the control, e.g. Left -50 and
                            ' Right 10 on a 200-wide control is drawn, while Right exactly 0 is
                            ' skipped.
                            If GraphicsData.DrawDataSmallTank.Row(r).PlateArr(q).PlateRect.Right > 0 AndAlso GraphicsData.DrawDataSmallTank.Row(r).PlateArr(q).PlateRect.Left < ctrl.Width AndAlso GraphicsData.DrawDataSmallTank.Row(r).PlateArr(q).PlateRect.Bottom > 0 AndAlso GraphicsData.DrawDataSmallTank.Row(r).PlateArr(q).PlateRect.Top < ctrl.Height Then
                                Try

                                    If GraphicsData.DrawDataSmallTank.Row(r).PlateArr(q).TrackArr IsNot Nothing Then
                                        For p = 0 To GraphicsData.DrawDataSmallTank.Row(r).PlateArr(q).TrackArr.Length - 1
                                            gr.FillRectangle(TB, GraphicsData.DrawDataSmallTank.Row(r).PlateArr(q).TrackArr(p).Rect)
                                            Try
                                                Dim o As Integer
                                                ' If NotArr is Nothing the inner Catch swallows the
                                                ' error; the track's own fill stays and the next
                                                ' track is still drawn.
                                                For o = 0 To GraphicsData.DrawDataSmallTank.Row(r).PlateArr(q).TrackArr(p).NotArr.Length - 1
                                                    gr.FillRectangle(TB, GraphicsData.DrawDataSmallTank.Row(r).PlateArr(q).TrackArr(p).NotArr(o).NotRect)
                                                Next
                                            Catch
                                            End Try

                                        Next
                                    End If
                                Catch
                                    Exit For
                                End Try

                            End If
                        Next
                    Catch
                        Exit For
                    End Try

                Next
            Catch
            End Try
            ' The transition pass sits outside the Try blocks above, so an exception while walking
            ' rows or plates here goes to the caller.
            For T = 0 To GraphicsData.DrawDataSmallTank.Row.Length - 1
                For D = 0 To GraphicsData.DrawDataSmallTank.Row(T).PlateArr.Length - 1
                    If GraphicsData.DrawDataSmallTank.Row(T).PlateArr(D).TransArr IsNot Nothing Then
                        Dim len As Integer
                        Try
                            len = GraphicsData.DrawDataSmallTank.Row(T).PlateArr(D).TransArr.Length - 1
                        Catch ex As Exception
                            Exit Sub
                        End Try

                        For L = 0 To len
                            gr.FillRectangle(TB, GraphicsData.DrawDataSmallTank.Row(T).PlateArr(D).TransArr(L).TransRect)
                        Next
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Outlines every plate in black and, before outlining, fills the current plate red; CurrRow
    ''' and CurrPlate are 1-based, e.g. CurrRow 2 and CurrPlate 3 match S = 1 and P = 2.
    ''' </summary>
    Private Sub SmallTankPlateDrawing(gr As Graphics)
        Dim grdata As New GraphicsData
        Dim P As Integer
        Dim S As Integer
        Try
            ' One-element array reused for each plate because DrawRectangles takes an array of
            ' RectangleF.
            Dim arr(0) As RectangleF
            For S = 0 To GraphicsData.DrawDataSmallTank.Row.Length - 1
                Try
                    Dim PlatePen As Pen
                    PlatePen = New Pen(Color.Black, -1)

                    For P = 0 To GraphicsData.DrawDataSmallTank.Row(S).PlateArr.Length - 1
                        If S = Common.CommonAtt.CurrRow - 1 AndAlso P = Common.CommonAtt.CurrPlate - 1 Then
                            Dim PaintBrush As New SolidBrush(Color.Red)
                            gr.FillRectangle(PaintBrush, GraphicsData.DrawDataSmallTank.Row(S).PlateArr(P).PlateRect)
                            PaintBrush.Dispose()
                        End If
                        arr(0) = GraphicsData.DrawDataSmallTank.Row(S).PlateArr(P).PlateRect
                        gr.DrawRectangles(PlatePen, arr)
                    Next
                    PlatePen.Dispose()
                Catch
                    ' An exception in one row stops drawing of all later rows.
                    Exit For
                End Try
            Next
        Catch
        End Try

    End Sub

    Public Sub OnlyDraw(Ctrl As Control)
        DrawPlate(Ctrl, True)
    End Sub
    ''' <summary>
    ''' Centres the current plate in Ctrl at the current Scale. The PlateCoor Row and Plate values
    ''' are 1-based indices into TankData. Orientation "H" lays the length horizontally; any other
    ''' value lays it vertically. The HorScroll and PreviousVScrollBarValue scroll values shift the
    ''' plate. For example, a 800x600 control, PlateLen 1000, PlateWidth 400 and Scale 0.5 give
    ''' Width 500, Height 200, Y = 200 + vertical scroll and X = 150 + HorScroll.
    ''' </summary>
    Private Sub FillPlateCoordinates(Ctrl As Control)
        Dim Offset As Integer = SinglePlateStruct.PlateCoor.HorScroll
        If TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PlateOrientation = "H" Then
            SinglePlateStruct.PlateCoor.PlateDimens.Y = CSng(Ctrl.Height / 2 - SinglePlateStruct.PlateCoor.PlateWidth * SinglePlateStruct.PlateCoor.Scale / 2 + SinglePlateStruct.PlateCoor.PreviousVScrollBarValue)
            SinglePlateStruct.PlateCoor.PlateDimens.Width = CSng(SinglePlateStruct.PlateCoor.PlateLen * SinglePlateStruct.PlateCoor.Scale)
            SinglePlateStruct.PlateCoor.PlateDimens.Height = CSng(SinglePlateStruct.PlateCoor.PlateWidth * SinglePlateStruct.PlateCoor.Scale)
            ' Assigning the Double result to an Integer rounds it to a whole pixel, so X is
            ' snapped while Y keeps its fraction.
            Dim Offset1 As Integer = Ctrl.Width / 2 - SinglePlateStruct.PlateCoor.PlateDimens.Width / 2
            SinglePlateStruct.PlateCoor.PlateDimens.X = CSng(Offset1 + Offset)
        Else
            SinglePlateStruct.PlateCoor.PlateDimens.Width = CSng(SinglePlateStruct.PlateCoor.PlateWidth * SinglePlateStruct.PlateCoor.Scale)
            SinglePlateStruct.PlateCoor.PlateDimens.Height = CSng(SinglePlateStruct.PlateCoor.PlateLen * SinglePlateStruct.PlateCoor.Scale)
            SinglePlateStruct.PlateCoor.PlateDimens.Y = CSng(Ctrl.Height / 2 - SinglePlateStruct.PlateCoor.PlateLen * SinglePlateStruct.PlateCoor.Scale / 2 + SinglePlateStruct.PlateCoor.PreviousVScrollBarValue)
            Dim Offset1 As Integer = (Ctrl.Width - SinglePlateStruct.PlateCoor.PlateDimens.Width) / 2
            SinglePlateStruct.PlateCoor.PlateDimens.X = CSng(Offset1 + Offset)
        End If
        GC.Collect()
    End Sub
    ''' <summary>
    ''' Same layout as FillPlateCoordinates, but the shift comes from CompPlateOffsetX and
    ''' CompPlateOffsetY instead of the scroll values.
    ''' </summary>
    Private Sub FillCompPlateCoordinates(Ctrl As Control)
        Dim Offset As Integer = Common.CommonAtt.CompPlateOffsetX

        If TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PlateOrientation = "H" Then
            SinglePlateStruct.PlateCoor.PlateDimens.Y = CSng(Ctrl.Height / 2 - SinglePlateStruct.PlateCoor.PlateWidth * SinglePlateStruct.PlateCoor.Scale / 2 + Common.CommonAtt.CompPlateOffsetY)
            SinglePlateStruct.PlateCoor.PlateDimens.Width = CSng(SinglePlateStruct.PlateCoor.PlateLen * SinglePlateStruct.PlateCoor.Scale)
            SinglePlateStruct.PlateCoor.PlateDimens.Height = CSng(SinglePlateStruct.PlateCoor.PlateWidth * SinglePlateStruct.PlateCoor.Scale)
            Dim Offset1 As Integer = Ctrl.Width / 2 - SinglePlateStruct.PlateCoor.PlateDimens.Width / 2
            SinglePlateStruct.PlateCoor.PlateDimens.X = CSng(Offset1 + Offset)
        Else
            SinglePlateStruct.PlateCoor.PlateDimens.Width = CSng(SinglePlateStruct.PlateCoor.PlateWidth * SinglePlateStruct.PlateCoor.Scale)
            SinglePlateStruct.PlateCoor.PlateDimens.Height = CSng(SinglePlateStruct.PlateCoor.PlateLen * SinglePlateStruct.PlateCoor.Scale)
            SinglePlateStruct.PlateCoor.PlateDimens.Y = CSng(Ctrl.Height / 2 - SinglePlateStruct.PlateCoor.PlateLen * SinglePlateStruct.PlateCoor.Scale / 2 + Common.CommonAtt.CompPlateOffsetY)
            Dim Offset1 As Integer = (Ctrl.Width - SinglePlateStruct.PlateCoor.PlateDimens.Width) / 2
            SinglePlateStruct.PlateCoor.PlateDimens.X = CSng(Offset1 + Offset)
        End If
        GC.Collect()
    End Sub
    ''' <summary>
    ''' Lays the plate out with its length horizontal whatever its orientation, centres it
    ''' vertically with no scroll shift, and moves X by PrintOffsetX.
    ''' </summary>
    Private Sub FillPlateCoordinatesPRINT(Ctrl As Control, PrintOffsetX As Double)
        Dim TR As New SinglePlateStruct.SinglePlate
        TR = SinglePlateStruct.PlateCoor
        SinglePlateStruct.PlateCoor.PlateDimens.Y = CSng(Ctrl.Height / 2 - SinglePlateStruct.PlateCoor.PlateWidth * SinglePlateStruct.PlateCoor.Scale / 2)
        SinglePlateStruct.PlateCoor.PlateDimens.Width = CSng(SinglePlateStruct.PlateCoor.PlateLen * SinglePlateStruct.PlateCoor.Scale)
        SinglePlateStruct.PlateCoor.PlateDimens.Height = CSng(SinglePlateStruct.PlateCoor.PlateWidth * SinglePlateStruct.PlateCoor.Scale)

        Dim Offset1 As Integer = Ctrl.Width / 2 - SinglePlateStruct.PlateCoor.PlateDimens.Width / 2
        SinglePlateStruct.PlateCoor.PlateDimens.X = CSng(Offset1 + PrintOffsetX)

        GC.Collect()
    End Sub
    ''' <summary>
    ''' Fits the plate length to the control width, then shrinks the scale if the plate width would
    ''' exceed the height, and multiplies by Scale in both cases. With an 800x600 control, length
    ''' 2000 and Scale 1, a width of 1000 keeps 0.4 because 400 fits within 600. A width of 2000
    ''' needs 800 pixels, so the scale falls back to 600 / 2000 = 0.3.
    ''' </summary>
    Private Sub SetScaleHor(ctrl As Control, PlateLength As Integer, Scale As Double, RowIndex As Integer, PlateIndex As Integer)

        Dim newScale As Double = (ctrl.Width / (PlateLength)) * Scale

        If (newScale * TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth) > ctrl.Height Then
            newScale = (ctrl.Height / (TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth)) * Scale
        End If
        SinglePlateStruct.PlateCoor.Scale = newScale

    End Sub
    ''' <summary>
    ''' Same fit with the axes swapped, so the length runs down the control; unlike SetScaleHor, the
    ''' result is rounded to four decimals.
    ''' </summary>
    Private Sub SetScaleVert(ctrl As Control, PlateLength As Integer, Scale As Double, RowIndex As Integer, PlateIndex As Integer)
        Dim newScale As Double = (ctrl.Height / (PlateLength)) * Scale

        If (newScale * TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth) > ctrl.Width Then
            newScale = (ctrl.Width / (TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth)) * Scale
        End If
        SinglePlateStruct.PlateCoor.Scale = Math.Round(newScale, 4)
    End Sub
    ''' <summary>
    ''' Fits only the plate width to the control height and ignores the length; the vertical variant
    ''' below fits it to the width instead and rounds to four decimals.
    ''' </summary>
    Private Sub SetScaleHorWIDTH(ctrl As Control, Platewidth As Integer, SPS As SinglePlateStruct, Scale As Double)
        Dim newScale As Double = (ctrl.Height / (Platewidth)) * Scale
        SinglePlateStruct.PlateCoor.Scale = newScale
    End Sub
    Private Sub SetScaleVertWIDTH(ctrl As Control, Platewidth As Integer, SPS As SinglePlateStruct, Scale As Double)
        Dim newScale As Double = (ctrl.Width / (Platewidth)) * Scale
        SinglePlateStruct.PlateCoor.Scale = Math.Round(newScale, 4)
    End Sub
    ''' <summary>
    ''' Draws a 40-pixel circle centred on the plate corner named by PlateRef ("BR", "BL", "TL" or
    ''' "TR"); any other value draws nothing, and every exception is swallowed.
    ''' </summary>
    Private Sub DrawPlateRef(g As Graphics)
        Try

            Dim CoordsForPlate As New SinglePlateStruct.SinglePlate
            CoordsForPlate = SinglePlateStruct.PlateCoor

            Dim Ref As String = CoordsForPlate.PlateRef
            Dim PlateDimens As RectangleF = CoordsForPlate.PlateDimens
            Dim PlatePen As Pen = New Pen(Color.Black, 2)
            Dim PaintBrush As New System.Drawing.Drawing2D.HatchBrush(Common.CommonAtt.RefHatchStyle, Common.CommonAtt.RefColour, Color.White)
            Dim Rectangle As Rectangle
            Rectangle = New Rectangle
            ' 20 is half the circle's size, so subtracting it centres the circle on the corner
            ' point rather than placing its top-left there.
            Dim Offset As Integer = 20
            Rectangle.Width = 40
            Rectangle.Height = 40


            Select Case Ref
                Case "BR"
                    Rectangle.X = CInt(PlateDimens.X + PlateDimens.Width - Offset)
                    Rectangle.Y = CInt(PlateDimens.Y + PlateDimens.Height - Offset)
                    g.DrawEllipse(PlatePen, Rectangle)
                    ' The hatch fill is painted after the 2-pixel outline and covers its inner
                    ' half.
                    g.FillEllipse(PaintBrush, Rectangle)
                Case "BL"
                    Rectangle.X = CInt(PlateDimens.X - Offset)
                    Rectangle.Y = CInt(PlateDimens.Y + PlateDimens.Height - Offset)
                    g.DrawEllipse(PlatePen, Rectangle)
                    g.FillEllipse(PaintBrush, Rectangle)
                Case "TL"
                    Rectangle.X = CInt(PlateDimens.X - Offset)
                    Rectangle.Y = CInt(PlateDimens.Y - Offset)
                    g.DrawEllipse(PlatePen, Rectangle)
                    g.FillEllipse(PaintBrush, Rectangle)
                Case "TR"
                    Rectangle.X = CInt(PlateDimens.X + PlateDimens.Width - Offset)
                    Rectangle.Y = CInt(PlateDimens.Y - Offset)
                    g.DrawEllipse(PlatePen, Rectangle)
                    g.FillEllipse(PaintBrush, Rectangle)
            End Select
            PlatePen.Dispose()
            PaintBrush.Dispose()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Print variant of DrawPlateRef whose circle scales with the plate and which has no exception
    ''' handling, so errors reach the caller.
    ''' </summary>
    Private Sub DrawPlateRefPRINT(g As Graphics)

        Dim CoordsForPlate As New SinglePlateStruct.SinglePlate
        CoordsForPlate = SinglePlateStruct.PlateCoor

        Dim Ref As String = CoordsForPlate.PlateRef
        Dim PlateDimens As RectangleF = CoordsForPlate.PlateDimens
        Dim PlatePen As Pen = New Pen(Color.Black, 2)
        Dim PaintBrush As New System.Drawing.Drawing2D.HatchBrush(Common.CommonAtt.RefHatchStyle, Common.CommonAtt.RefColour, Color.White)
        Dim Rectangle As Rectangle
        Rectangle = New Rectangle
        ' With Scale 0.3 the circle is 30 pixels wide and the offset is 15, which keeps it centred
        ' on the corner.
        Dim Offset As Integer = CInt(50 * SinglePlateStruct.PlateCoor.Scale)
        Rectangle.Width = CInt(100 * SinglePlateStruct.PlateCoor.Scale)
        Rectangle.Height = CInt(100 * SinglePlateStruct.PlateCoor.Scale)
        Dim Orientation As String = SinglePlateStruct.PlateCoor.PlateOrient
        ' Upper-casing lets "v" match too; a PlateOrient of Nothing would throw here.
        Orientation = Orientation.ToUpper()
        ' Moves a vertical plate's reference corner one step clockwise (TL to TR, TR to BR, BR to
        ' BL, BL to TL), because the print layout always draws the plate with its length
        ' horizontal.
        If Orientation = "V" Then
            Select Case Ref
                Case "BL"
                    Ref = "TL"
                Case "BR"
                    Ref = "BL"
                Case "TR"
                    Ref = "BR"
                Case "TL"
                    Ref = "TR"
            End Select
        End If

        Select Case Ref
            Case "BR"
                Rectangle.X = CInt(PlateDimens.X + PlateDimens.Width - Offset)
                Rectangle.Y = CInt(PlateDimens.Y + PlateDimens.Height - Offset)
                g.DrawEllipse(PlatePen, Rectangle)
                g.FillEllipse(PaintBrush, Rectangle)
            Case "BL"
                Rectangle.X = CInt(PlateDimens.X - Offset)
                Rectangle.Y = CInt(PlateDimens.Y + PlateDimens.Height - Offset)
                g.DrawEllipse(PlatePen, Rectangle)
                g.FillEllipse(PaintBrush, Rectangle)
            Case "TL"
                Rectangle.X = CInt(PlateDimens.X - Offset)
                Rectangle.Y = CInt(PlateDimens.Y - Offset)
                g.DrawEllipse(PlatePen, Rectangle)
                g.FillEllipse(PaintBrush, Rectangle)
            Case "TR"
                Rectangle.X = CInt(PlateDimens.X + PlateDimens.Width - Offset)
                Rectangle.Y = CInt(PlateDimens.Y - Offset)
                g.DrawEllipse(PlatePen, Rectangle)
                g.FillEllipse(PaintBrush, Rectangle)
        End Select
        PlatePen.Dispose()
        PaintBrush.Dispose()

    End Sub
End Class
