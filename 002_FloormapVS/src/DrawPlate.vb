' Lays out, colours and hit-tests the plates of a tank map, including the single-plate edit
' screen. DrawEditPlate is the entry point for the edit screen. It stores the chosen row and plate
' in the shared SinglePlateStruct.EditPlate, sets its scale, fills the plate rectangle, fills the
' track and defect coordinates and then draws; each step reads what the step before it wrote, so
' this order must be kept. CheckPolygon and CheckPicturePolygon turn a mouse point into the index
' of the defect polygon or real picture under it, using 0 and -1 as their not-found values. The
' OverlapPlate helpers place one track rectangle edge per call from the bottom, top or left of a
' plate. Each track after the first is placed relative to the track before it, so they must be
' called in increasing track order.
Option Explicit On
Imports FloormapVS.Common

Partial Public Class DrawPlate
    Inherits FillGraphicData

    ''' <summary>
    ''' Brushes, pens and the font are built once per instance from the CommonAtt colours at
    ''' construction time. Color is a value type, so a colour changed in CommonAtt later does not
    ''' reach an existing instance.
    ''' </summary>
    Dim TB As New SolidBrush(CommonAtt.TrackColour)
    Dim TBT As New SolidBrush(CommonAtt.TrackColourTransparent)
    Dim Nb As New SolidBrush(CommonAtt.PlateColour)
    Dim CrackBrush As New SolidBrush(Color.Red)
    Dim CrackFont As New Font("Arial", 10, FontStyle.Regular)
    Dim P As New Pen(Color.Black, 2)
    Dim bExist As New Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.DiagonalCross, Color.Salmon, Color.Wheat)
    ''' <summary>
    ''' Pens.Black is the shared system pen, so this field must not be disposed along with the
    ''' instance-owned pens and brushes.
    ''' </summary>
    Dim NotBorderPen As Pen = Pens.Black
    Dim NotBorderBrush As New Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.DiagonalCross, CommonAtt.NotForeColor, CommonAtt.NotBackColor)
    Dim NotCOMMENTBorderBrush As New Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.DiagonalCross, CommonAtt.NotCOMMENTForeColor, CommonAtt.NotCOMMENTBackColor)
    'Fix to show correctly selected track on edit plate screen
    Dim BackBuffer_EditPlate As Bitmap
    Private IdentifyColourForTopBottoma As Integer
    Dim BackBufferDrawPlate As Bitmap
    Dim gPlate As Graphics
    Private BackBuffer As Bitmap = New Bitmap(10, 10) 'places holder but issue with GC no overload exception

    Dim x As Single
    Dim SmallLoop As Integer
    Dim smallStep As Single
    Dim largeStep As Single
    Dim units As String

    Public Function SelectColour(ByVal Val As Integer) As Color
        Dim NewColourClass As New ColourClass
        Dim CurrentColour As Color
        ' Cases are tested top to bottom and the first match wins, so each band covers ten values.
        ' For example, 45 fails < 20, < 30 and < 40 and gives Less50, any negative value gives
        ' Less20, and 90 or above gives Less100.
        Select Case Val
            Case Is < 20
                CurrentColour = ColourClass.Colour.Less20
            Case Is < 30
                CurrentColour = ColourClass.Colour.Less30
            Case Is < 40
                CurrentColour = ColourClass.Colour.Less40
            Case Is < 50
                CurrentColour = ColourClass.Colour.Less50
            Case Is < 60
                CurrentColour = ColourClass.Colour.Less60
            Case Is < 70
                CurrentColour = ColourClass.Colour.Less70
            Case Is < 80
                CurrentColour = ColourClass.Colour.Less80
            Case Is < 90
                CurrentColour = ColourClass.Colour.Less90
            Case Is >= 90
                CurrentColour = ColourClass.Colour.Less100
        End Select
        Return CurrentColour
    End Function

    ''' <summary>
    ''' Checks whether point of mouse pointer is inside Polygon of plate 
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <param name="Row"></param>
    ''' <param name="Plate"></param>
    ''' <returns>0 if no Polygon exist or Nothing found otherwise returns index of polygon found</returns>
    Public Function CheckPolygon(ByVal X As Integer, ByVal Y As Integer, ByVal Row As Integer, ByVal Plate As Integer, ByVal Scale As Double, ByVal IsEditPlate As Boolean) As Integer
        ' Nothing ever assigns retvalue, so a swallowed exception and a point that hits no polygon
        ' both return 0.
        Dim retvalue As Integer
        Try
            'return 0 if noe polygon
            If TankData.Tank.Row(Row).Plates(Plate).DefectPoly Is Nothing Then
                Return 0
            Else
                Dim PlatePos As Point
                Dim AnnularStruct As New AnnularStruct
                ' Polygons are tested from the highest index down, so the highest-indexed polygon
                ' that contains the point wins. Index 0 is never tested, which keeps 0 free to
                ' mean "none found".
                For i = TankData.Tank.Row(Row).Plates(Plate).DefectPoly(0).Poly.Length - 1 To 1 Step -1
                    Dim gp As New Drawing2D.GraphicsPath
                    ' Segments join point k to point k+1 for k up to Length-3, so the last segment
                    ' ends at point Length-2. CloseFigure then joins that point back to point 0.
                    For PolyIndex As Integer = 0 To TankData.Tank.Row(Row).Plates(Plate).DefectPoly(0).Poly(i).Poly.Length - 1 - 2
                        Dim EditPlatePosition As Point
                        Dim polyPoint1 As Point
                        Dim polyPoint2 As Point
                        Dim PointA As New Point
                        Dim PointB As New Point
                        If IsEditPlate Then
                            ' The origin is that of the edit-plate view or of the given plate on
                            ' the overview, chosen by IsEditPlate. Both lookups are repeated for
                            ' every segment.
                            EditPlatePosition = Forms.FormParent.GetOriginOfPlate_EditPlate
                        Else
                            EditPlatePosition = Forms.FormParent.GetOriginOfPlate_ViewPlate(Row, Plate)
                        End If

                        ' The X and Y of PlatePos are used as per-axis multipliers on the polygon
                        ' coordinates, not as an offset.
                        PlatePos = Forms.FormParent.CalculatePolygonPlatePosition(Row, Plate)
                        polyPoint1 = TankData.Tank.Row(Row).Plates(Plate).DefectPoly(0).Poly(i).Poly(PolyIndex)
                        polyPoint2 = TankData.Tank.Row(Row).Plates(Plate).DefectPoly(0).Poly(i).Poly(PolyIndex + 1)

                        ' Y is negated because polygon Y grows upward while screen Y grows down.
                        ' Example: origin (100,200), Scale 2, PlatePos (1,1) and polygon point
                        ' (10,5) give screen point (120,190). The Double results are converted
                        ' implicitly to Integer, with rounding.
                        PointA.X = EditPlatePosition.X + (Scale * polyPoint1.X * PlatePos.X)
                        PointA.Y = EditPlatePosition.Y + (Scale * -polyPoint1.Y * PlatePos.Y)
                        PointB.X = EditPlatePosition.X + (Scale * polyPoint2.X * PlatePos.X)
                        PointB.Y = EditPlatePosition.Y + (Scale * -polyPoint2.Y * PlatePos.Y)

                        gp.AddLine(PointA, PointB)
                    Next
                    ' CloseFigure makes the path a closed outline so IsVisible can test whether
                    ' the point is inside it.
                    gp.CloseFigure()
                    ' IsVisible uses the path's default alternate fill mode, so a point inside a
                    ' self-crossing region that is filled an even number of times counts as
                    ' outside.
                    Dim isVisible As Boolean = gp.IsVisible(X, Y)
                    gp.Dispose()
                    If isVisible Then
                        Return i
                    End If
                Next
            End If
        Catch ex As Exception
            'if no polygon exist return 0
        End Try
        Return retvalue
    End Function

    ''' <summary>
    ''' Multiplies the distance by the shared PlateCoor scale. Example: a scale of 0.2 turns 50 into
    ''' 10.
    ''' </summary>
    Public Function DistanceToVacValues(ByVal distance As Double) As Double
        Dim SPS As New SinglePlateStruct
        Dim returnValue As Double
        returnValue = SinglePlateStruct.PlateCoor.Scale * distance
        Return returnValue

    End Function

    ''' <summary>
    ''' Logic to draw Edit Plate rectangle and tracks and to determine horizontal or vertical view by PlateDescription
    ''' </summary>
    ''' <param name="Row"></param>
    ''' <param name="Plate"></param>
    ''' <param name="Ctrl"></param>
    ''' <param name="scale"></param>
    ''' <param name="Reset"></param>
    ''' <remarks></remarks>
    Public Sub DrawEditPlate(ByVal Row As Integer, ByVal Plate As Integer, ByVal Ctrl As Control, ByVal scale As Double, ByVal Reset As Boolean)
        ' With no rows loaded, nothing is set up or drawn and the shared EditPlate keeps its
        ' previous contents.
        If Not TankData.Tank.Row Is Nothing Then
            Dim SPS As New SinglePlateStruct
            Dim LastTrackIndex As Integer

            ' Row and Plate go into the shared EditPlate first, because FillEditPlateCoordinates
            ' reads the plate back through these indexes.
            SinglePlateStruct.EditPlate.Row = Row
            SinglePlateStruct.EditPlate.Plate = Plate

            ' Only an exact "H" selects the horizontal layout; any other orientation value uses
            ' the vertical one.
            If TankData.Tank.Row(SinglePlateStruct.EditPlate.Row).Plates(SinglePlateStruct.EditPlate.Plate).PlateOrientation = "H" Then
                ' On-screen plate width with the length fitted to the control width, as the
                ' horizontal layout does. Example: control width 400, length 2000, plate width
                ' 1800 and scale 1 give 360, which fits a control 400 high, so a reset picks 0.95.
                Dim PlateWidthHorizontal As Double = (TankData.Tank.Row(Row).Plates(Plate).PlateWidth * ((Ctrl.Width / TankData.Tank.Row(Row).Plates(Plate).PlateLength) * scale))
                ' Reset overrides the caller's scale, and only in the horizontal layout. It uses
                ' 0.75 when a length-fitted plate would be taller than the control and 0.95
                ' otherwise.
                If Reset Then
                    If PlateWidthHorizontal > Ctrl.Height Then
                        scale = 0.75
                    Else
                        scale = 0.95
                    End If

                End If
                SetEditPlateScaleHor(Ctrl, CInt(TankData.Tank.Row(Row).Plates(Plate).PlateLength), SPS, scale)
            Else
                ' The vertical layout fits the length to the control height and uses the caller's
                ' scale even when Reset is set.
                SetEditPlateScaleVert(Ctrl, CInt(TankData.Tank.Row(Row).Plates(Plate).PlateLength), SPS, scale)
            End If
            'Fix for Track construction (of last one) in external editor
            Try
                ' If the plate has no track array, the exception is swallowed and LastTrackIndex
                ' stays 0.
                LastTrackIndex = TankData.Tank.Row(Row).Plates(Plate).Track.Length - 1
            Catch ex As Exception
            End Try
            ' ReDim without Preserve replaces the track and transform arrays with one empty
            ' element each, so nothing from the previously edited plate is carried over.
            ReDim SinglePlateStruct.EditPlate.Track(0)
            ReDim SinglePlateStruct.EditPlate.Trans(0)
            ' Width and length are rounded to whole units here, and FillEditPlateCoordinates uses
            ' these rounded values.
            SinglePlateStruct.EditPlate.PlateWidth = CInt(TankData.Tank.Row(Row).Plates(Plate).PlateWidth)
            SinglePlateStruct.EditPlate.PlateLen = CInt(TankData.Tank.Row(Row).Plates(Plate).PlateLength)

            Try
                ' If ToUpper throws, the previous plate's value stays in
                ' PlateRef; the same holds for PlateOrient below.
                SinglePlateStruct.EditPlate.PlateRef = TankData.Tank.Row(Row).Plates(Plate).TankDatum.ToUpper
            Catch
            End Try
            Try
                SinglePlateStruct.EditPlate.PlateOrient = TankData.Tank.Row(Row).Plates(Plate).PlateOrientation.ToUpper
            Catch
            End Try


            ' This must run after the scale and the PlateWidth and PlateLen values above are set,
            ' because the rectangle is computed from them.
            FillEditPlateCoordinates(Ctrl)

            ' Failures while filling track or defect coordinates are swallowed, so the plate
            ' rectangle is still drawn without those parts.
            Try
                FillEditPlateTrackCoordinates(Row, Plate)
            Catch ex As Exception
            End Try

            Try
                ' The defect fill receives the last track index found above, or 0 when the plate
                ' had no tracks.
                FillEditDefectCoordinates(Row, Plate, LastTrackIndex)
            Catch ex As Exception

            End Try
            ' Calls the overload that draws from the shared EditPlate state filled above.
            DrawEditPlate(Ctrl)
        End If
    End Sub

    ''' <summary>
    ''' Checks whether point of mouse pointer inside real respresentation of plate 
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="mouse_X"></param>
    ''' <param name="mouse_Y"></param>
    ''' <param name="row"></param>
    ''' <param name="plate"></param>
    ''' <param name="IsAnnular"></param>
    ''' <param name="PlateRef"></param>
    ''' <param name="PlateRect"></param>
    ''' <returns></returns>
    Public Function CheckPicturePolygon(ByVal g As Graphics, ByVal mouse_X As Integer, ByVal mouse_Y As Integer, ByVal row As Integer, ByVal plate As Integer, ByVal annular As Integer, ByVal IsAnnular As Boolean, ByVal PlateRef As String, ByVal PlateRect As RectangleF, ByVal scale As Double) As Integer
        Try
            Dim gp As System.Drawing.Drawing2D.GraphicsPath
            Dim visible As Boolean
            Dim x As Integer, y As Integer

            Dim AnnularStruct As New AnnularStruct
            Dim SPS As New SinglePlateStruct
            If IsAnnular Then

                'Check Polygon inside real representation for annular plate

                Dim length As Integer
                ' Reading the length is a probe: if any level of the ring or annular path is
                ' missing, the exception leads to -1 before the loop starts.
                Try
                    length = TankData.Real_Pictures.Ring(CommonAtt.annular_ring_number).Annular(annular).Real_Representation.Length
                Catch ex As Exception
                    Return -1
                End Try
                ' Pictures are tested in increasing index order and the first hit is returned.
                ' Unlike CheckPolygon, index 0 is a valid result and -1 means not found.
                For i As Integer = 0 To TankData.Real_Pictures.Ring(CommonAtt.annular_ring_number).Annular(annular).Real_Representation.Length - 1
                    ' Stored picture coordinates are scaled, then rounded to whole pixels with
                    ' CInt, before the shape is built around them.
                    x = CInt(TankData.Real_Pictures.Ring(CommonAtt.annular_ring_number).Annular(annular).Real_Representation(i).X * scale)
                    y = CInt(TankData.Real_Pictures.Ring(CommonAtt.annular_ring_number).Annular(annular).Real_Representation(i).Y * scale)
                    gp = Draw_real_representations_get_shape_annular(x, y, scale)

                    gp.CloseFigure()

                    'Are X and Y of mouse within polygon shape
                    visible = gp.IsVisible(mouse_X, mouse_Y)
                    gp.Dispose()
                    If visible Then
                        'return index of real representation found
                        Return i
                    End If
                Next

                'if no polygon found in real representation return -1
                Return -1
            Else
                Dim length As Integer
                Try
                    ' The same probe as in the annular branch: a missing row, plate or picture
                    ' array gives -1.
                    length = TankData.Real_Pictures.Row(row).Plate(plate).Real_Representation.Length
                Catch ex As Exception
                    Return -1
                End Try
                For i As Integer = 0 To TankData.Real_Pictures.Row(row).Plate(plate).Real_Representation.Length - 1
                    x = CInt(TankData.Real_Pictures.Row(row).Plate(plate).Real_Representation(i).X * scale)
                    y = CInt(TankData.Real_Pictures.Row(row).Plate(plate).Real_Representation(i).Y * scale)
                    ' Unlike the annular shape, the plate shape is also given the plate reference
                    ' and the plate rectangle.
                    gp = Draw_real_representations_get_shape(x, y, scale, PlateRef, PlateRect)

                    gp.CloseFigure()

                    'Are X and Y of mouse within polygon shape
                    visible = gp.IsVisible(mouse_X, mouse_Y)
                    gp.Dispose()
                    If visible Then
                        'return index of real representation found
                        Return i
                    End If
                Next

                'if no polygon found in real representation return -1
                Return -1
            End If
        Catch ex As Exception
            ' An exception anywhere, including while a shape is being built, is reported the same
            ' way as no hit.
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Scale plate based on width, length and scale of edit plate dialog
    ''' </summary>
    ''' <param name="ctrl"></param>
    ''' <param name="PlateLength"></param>
    ''' <param name="SPS"></param>
    ''' <param name="Scale"></param>
    Private Sub SetEditPlateScaleHor(ByVal ctrl As Control, ByVal PlateLength As Integer, ByVal SPS As SinglePlateStruct, ByVal Scale As Double)
        'Set starting scaling of plate in edit screen
        Dim EditScale = (ctrl.Width / PlateLength) * Scale
        ' The scale is in screen pixels per plate unit, fitting the length to the control width.
        ' Example: width 400, length 2000 and Scale 0.95 give 0.19. A length of 0 gives Infinity,
        ' not an exception, because / always divides as Double.
        SinglePlateStruct.EditPlate.Scale = EditScale
    End Sub

    Private Sub SetEditPlateScaleVert(ByVal ctrl As Control, ByVal PlateLength As Integer, ByVal SPS As SinglePlateStruct, ByVal Scale As Double)
        'Set starting scaling of plate in edit screen
        Dim EditScale = (ctrl.Height / PlateLength) * Scale
        ' The same calculation, but the length is fitted to the control height, matching the
        ' vertical layout in which length runs down the screen.
        SinglePlateStruct.EditPlate.Scale = EditScale
    End Sub

    ''' <summary>
    ''' Centres the scaled plate in the control and then shifts it by the shared edit offsets. The
    ''' results go into EditPlate.PlateDimens, which the drawing overload reads.
    ''' </summary>
    Private Sub FillEditPlateCoordinates(ByVal Ctrl As Control)
        'Fill dimensions used for drawing the edit plate rectangle
        Dim SP As New SinglePlateStruct
        If TankData.Tank.Row(SinglePlateStruct.EditPlate.Row).Plates(SinglePlateStruct.EditPlate.Plate).PlateOrientation = "H" Then
            ' Horizontal: length runs along X and width along Y. Example: a 400x400 control,
            ' length 2000, width 1800 and scale 0.19 give a 380x342 rectangle at (10,29) before
            ' the offsets are added.
            Dim x = CInt((Ctrl.Width / 2) - ((SinglePlateStruct.EditPlate.PlateLen * SinglePlateStruct.EditPlate.Scale) / 2))
            SinglePlateStruct.EditPlate.PlateDimens.X = x + CommonAtt.EditOffsetX
            SinglePlateStruct.EditPlate.PlateDimens.Y = CSng((Ctrl.Height / 2) - ((SinglePlateStruct.EditPlate.PlateWidth * SinglePlateStruct.EditPlate.Scale) / 2) + CommonAtt.EditOffsety)
            SinglePlateStruct.EditPlate.PlateDimens.Width = SinglePlateStruct.EditPlate.PlateLen * SinglePlateStruct.EditPlate.Scale
            SinglePlateStruct.EditPlate.PlateDimens.Height = SinglePlateStruct.EditPlate.PlateWidth * SinglePlateStruct.EditPlate.Scale
        Else
            ' Vertical: the axes are swapped, so width runs along X and length along Y. Each is
            ' centred the same way.
            Dim x As Integer = CInt((Ctrl.Width - (SinglePlateStruct.EditPlate.PlateWidth * SinglePlateStruct.EditPlate.Scale)) / 2)
            SinglePlateStruct.EditPlate.PlateDimens.X = x + CommonAtt.EditOffsetX
            SinglePlateStruct.EditPlate.PlateDimens.Width = SinglePlateStruct.EditPlate.PlateWidth * SinglePlateStruct.EditPlate.Scale
            SinglePlateStruct.EditPlate.PlateDimens.Height = SinglePlateStruct.EditPlate.PlateLen * SinglePlateStruct.EditPlate.Scale
            SinglePlateStruct.EditPlate.PlateDimens.Y = CSng((Ctrl.Height / 2) - ((SinglePlateStruct.EditPlate.PlateLen * SinglePlateStruct.EditPlate.Scale) / 2) + CommonAtt.EditOffsety)
        End If
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Places the top edge of track TrackLoop when tracks are stacked upward from the plate bottom.
    ''' RowIndex and PlateIndex are one-based, since the tank data is read at index minus one.
    ''' Plate.Track must already hold an entry at TrackLoop. Missing tank data raises an exception
    ''' that goes to the caller.
    ''' </summary>
    Private Sub OverlapPlateBottom(ByRef RowIndex As Integer, ByRef PlateIndex As Integer, ByRef Plate As SinglePlateStruct.SinglePlate, ByRef TrackLoop As Integer, ByVal PlateTop As Integer, ByVal PlateBottom As Integer, ByVal ScaledTrackWidth As Double, ByVal scale As Double, ByVal IsPrinting As Boolean)

        ' The first track is placed from the plate data; every later track is placed from the
        ' Rect.Y of the track before it.
        If TrackLoop = 0 Then
            If MachineUsed = MachineType.CorrosionTRAK Then
                ' At TrackLoop 0 the Overlap term is multiplied by zero. Example: bottom 500,
                ' track width 40, SideOffset 10 and scale 0.5 give 500 - 40 - 5 = 455.
                Plate.Track(TrackLoop).Rect.Y = CSng(PlateBottom - ((TrackLoop + 1) * ScaledTrackWidth) - ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset) * scale) + ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Overlap) * TrackLoop) * scale)
            Else 'Is IntelliTRAK
                ' When printing a vertical plate, the Y2 < X1 test decides which stored coordinate
                ' gives the first track's position. That coordinate is used only when it exceeds
                ' SideOffset; otherwise the side-offset formula is used.
                If IsPrinting And TrackLoop = 0 And Plate.PlateOrient = "V" Then
                    If TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Y2 < TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).X1 Then     ' Vertical and flipped

                        If TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Y2 > TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset Then
                            Plate.Track(TrackLoop).Rect.Y = CSng(PlateBottom - (TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Y2 * scale))
                        Else
                            Plate.Track(TrackLoop).Rect.Y = CSng(PlateBottom - ((TrackLoop + 1) * ScaledTrackWidth) - ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset) * scale) + ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Overlap) * TrackLoop) * scale)

                        End If
                    ElseIf TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).X1 > TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset Then                ' Vertical and not flipped
                        Plate.Track(TrackLoop).Rect.Y = CSng(PlateBottom - (TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).X1 * scale))
                    Else
                        Plate.Track(TrackLoop).Rect.Y = CSng(PlateBottom - ((TrackLoop + 1) * ScaledTrackWidth) - ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset) * scale) + ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Overlap) * TrackLoop) * scale)
                    End If
                Else
                    ' In every other case Y2 is used when it exceeds SideOffset, placing the track
                    ' that many scaled units above the bottom.
                    If TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Y2 > TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset Then
                        Plate.Track(TrackLoop).Rect.Y = CSng(PlateBottom - (TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Y2 * scale))
                    Else
                        Plate.Track(TrackLoop).Rect.Y = CSng(PlateBottom - ((TrackLoop + 1) * ScaledTrackWidth) - ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset) * scale) + ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Overlap) * TrackLoop) * scale)

                    End If
                End If
            End If

        Else
            If MachineUsed = MachineType.CorrosionTRAK Then
                ' Later tracks sit one scaled track width above the previous one, with no overlap.
                Plate.Track(TrackLoop).Rect.Y = CSng(Plate.Track(TrackLoop - 1).Rect.Y - ScaledTrackWidth)
            Else 'Is IntelliTRAK
                ' Overlap pulls each track back down. Example: previous 455, width 40, Overlap 8
                ' and scale 0.5 give 455 - 40 + 4 = 419.
                Plate.Track(TrackLoop).Rect.Y = CSng(Plate.Track(TrackLoop - 1).Rect.Y - ScaledTrackWidth + (TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Overlap) * scale)
            End If

        End If

        ' A track above the plate top is moved to the top plus the scaled side offset. Only its
        ' top edge is checked here, not its height.
        If Plate.Track(TrackLoop).Rect.Y < PlateTop Then
            Plate.Track(TrackLoop).Rect.Y = CSng(PlateTop + ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset) * scale))

        End If

    End Sub

    ''' <summary>
    ''' The mirror of OverlapPlateBottom: tracks are stacked downward from the plate top, with the
    ''' same one-based indexes and the same precondition on Plate.Track.
    ''' </summary>
    Private Sub OverlapPlateTop(ByRef RowIndex As Integer, ByRef PlateIndex As Integer, ByRef Plate As SinglePlateStruct.SinglePlate, ByRef TrackLoop As Integer, ByVal PlateTop As Integer, ByVal PlateBottom As Integer, ByVal ScaledTrackWidth As Double, ByVal scale As Double, ByVal IsPrinting As Boolean)

        If TrackLoop = 0 Then
            If MachineUsed = MachineType.CorrosionTRAK Then
                ' With TrackLoop 0 the first track's top edge is simply the plate top plus the
                ' scaled side offset.
                Plate.Track(TrackLoop).Rect.Y = CSng(PlateTop + (TrackLoop * ScaledTrackWidth) + ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset) * scale) - ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Overlap) * TrackLoop) * scale)
            Else 'Is IntelliTRAK
                If IsPrinting And TrackLoop = 0 And Plate.PlateOrient = "V" Then
                    If TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Y2 < TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).X1 Then     ' Vertical and flipped
                        If TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Y2 > TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset Then
                            Plate.Track(TrackLoop).Rect.Y = CSng(PlateTop + (TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Y2 * scale))
                        Else
                            Plate.Track(TrackLoop).Rect.Y = CSng(PlateTop + (TrackLoop * ScaledTrackWidth) + ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset) * scale) - ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Overlap) * TrackLoop) * scale)
                        End If
                    ElseIf TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).X1 > TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset Then                ' Vertical and not flipped
                        Plate.Track(TrackLoop).Rect.Y = CSng(PlateTop + (TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).X1 * scale))
                    Else
                        Plate.Track(TrackLoop).Rect.Y = CSng(PlateTop + (TrackLoop * ScaledTrackWidth) + ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset) * scale) - ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Overlap) * TrackLoop) * scale)
                    End If
                Else
                    ' Outside printed vertical plates, the smaller of Y1 and Y2 is used when it
                    ' exceeds SideOffset; otherwise the side-offset position is used.
                    If TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Y1 < TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Y2 Then
                        If TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Y1 > TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset Then
                            Plate.Track(TrackLoop).Rect.Y = CSng(PlateTop + (TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Y1 * scale))

                        Else
                            Plate.Track(TrackLoop).Rect.Y = CSng(PlateTop + (TrackLoop * ScaledTrackWidth) + ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset) * scale) - ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Overlap) * TrackLoop) * scale)

                        End If
                    Else
                        If TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Y2 > TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset Then
                            Plate.Track(TrackLoop).Rect.Y = CSng(PlateTop + (TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Y2 * scale))

                        Else
                            Plate.Track(TrackLoop).Rect.Y = CSng(PlateTop + (TrackLoop * ScaledTrackWidth) + ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset) * scale) - ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Overlap) * TrackLoop) * scale)

                        End If
                    End If
                End If

            End If

        Else
            If MachineUsed = MachineType.CorrosionTRAK Then
                Plate.Track(TrackLoop).Rect.Y = CSng(Plate.Track(TrackLoop - 1).Rect.Y + ScaledTrackWidth)
            Else 'Is IntelliTRAK
                ' Each later track sits one scaled width below the previous one, pulled back up by
                ' the scaled Overlap of this track.
                Plate.Track(TrackLoop).Rect.Y = CSng(Plate.Track(TrackLoop - 1).Rect.Y + ScaledTrackWidth - (TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Overlap) * scale)
            End If

        End If
        ' Unlike the bottom variant, this clamp includes the track width and the bottom margin.
        ' Example: bottom 500, width 40, SideOffset 10 and scale 0.5 move any Y of 455 or more to
        ' exactly 455.
        If Plate.Track(TrackLoop).Rect.Y + ScaledTrackWidth + (TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset * scale) >= PlateBottom Then
            Plate.Track(TrackLoop).Rect.Y = CSng(PlateBottom - ScaledTrackWidth - ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset) * scale))
        End If

    End Sub


    ''' <summary>
    ''' Places the left edge of track TrackLoop when tracks run rightward from the plate's left
    ''' side. It uses the same one-based indexes and the same rule that Plate.Track must already
    ''' hold the entry.
    ''' </summary>
    Private Sub OverlapPlateLeft(ByRef RowIndex As Integer, ByRef PlateIndex As Integer, ByRef Plate As SinglePlateStruct.SinglePlate, ByRef TrackLoop As Integer, ByVal PlateLeft As Integer, ByVal PlateRight As Integer, ByVal ScaledTrackWidth As Double, ByVal scale As Double, ByVal IsPrinting As Boolean)
        'this is the left hand side so X is the width
        If TrackLoop = 0 Then
            If MachineUsed = MachineType.CorrosionTRAK Then
                ' CorrosionTRAK always starts the first track at the scaled side offset, ignoring
                ' the stored coordinates.
                Plate.Track(TrackLoop).Rect.X = CSng(PlateLeft + ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset) * scale))
            Else 'Is IntelliTRAK
                ' Horizontal plates use the smaller of X1 and X2 when it exceeds SideOffset. When
                ' the two are equal, X2 is the one tested.
                If Plate.PlateOrient = "H" Then
                    If TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).X1 < TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).X2 Then
                        If TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).X1 > TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset Then
                            Plate.Track(TrackLoop).Rect.X = CSng(PlateLeft + (TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).X1 * scale))
                        Else
                            Plate.Track(TrackLoop).Rect.X = CSng(PlateLeft + ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset) * scale))
                        End If
                    Else
                        If TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).X2 > TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset Then
                            Plate.Track(TrackLoop).Rect.X = CSng(PlateLeft + (TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).X2 * scale))
                        Else
                            Plate.Track(TrackLoop).Rect.X = CSng(PlateLeft + ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset) * scale))
                        End If
                    End If
                Else
                    'this is the vertical orientation flipped way round has to be "<=" 
                    If TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Y2 <= TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).X1 Then   ' Flipped or vertical
                        ' Vertical plates compare with >= rather than >. At equality both branches
                        ' give PlateLeft plus the scaled side offset, so the result is the same.
                        If TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Y2 >= TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset Then
                            Plate.Track(TrackLoop).Rect.X = CSng(PlateLeft + (TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Y2 * scale))
                        Else
                            Plate.Track(TrackLoop).Rect.X = CSng(PlateLeft + ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset) * scale))
                        End If
                    Else    ' Not Flipped
                        If TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).X1 >= TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset Then
                            Plate.Track(TrackLoop).Rect.X = CSng(PlateLeft + (TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).X1 * scale))
                        Else
                            Plate.Track(TrackLoop).Rect.X = CSng(PlateLeft + ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset) * scale))
                        End If
                    End If
                End If

            End If
        Else
            If MachineUsed = MachineType.CorrosionTRAK Then
                ' Later tracks are placed one scaled width to the right of the previous one; for
                ' IntelliTRAK the scaled Overlap of this track is subtracted.
                Plate.Track(TrackLoop).Rect.X = CSng(Plate.Track(TrackLoop - 1).Rect.X + ScaledTrackWidth)
            Else 'Is IntelliTRAK
                Plate.Track(TrackLoop).Rect.X = CSng(Plate.Track(TrackLoop - 1).Rect.X + ScaledTrackWidth - (TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).Track(TrackLoop).Overlap * scale))
            End If

        End If
        ' A track whose right edge plus the side margin reaches PlateRight is pulled back so that
        ' it ends exactly that margin inside the plate.
        If Plate.Track(TrackLoop).Rect.X + ScaledTrackWidth + (TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset * scale) >= PlateRight Then
            Plate.Track(TrackLoop).Rect.X = CSng(PlateRight - ScaledTrackWidth - ((TankData.Tank.Row(RowIndex - 1).Plates(PlateIndex - 1).SideOffset) * scale))
        End If
    End Sub


End Class
