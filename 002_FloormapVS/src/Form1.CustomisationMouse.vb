' Lets the user create, select, drag, restyle and delete the tank customisation shapes drawn on
' PictureBox17, and also holds title, coordinate-snapshot, thumbnail and annular-view helpers.
' MouseDown hit-tests the press point, records the press point and selection, and loads the
' editing controls. MouseMove either previews the new shape in ShapeTemp or shifts the selected
' shape by the distance moved since the last event. MouseUp adds a new shape to
' Tank.shapes.Shapes, or redraws after a drag, and then resets the shared state. The form-level
' NewShape, ShapeTemp, ShapeIndex (one less than the array slot it names), AppBMP and
' BMPWithoutShapes tie these handlers to the editing controls, which write into the shape and
' redraw through ModifyShape or RefreshShapeModification.
Option Strict Off
Imports FloormapVS.Common
Imports FloormapVS.Common.PublicProcedures
Imports FloormapVS.Common.CommonAttributes
Imports FloormapVS.Common.CommonAtt
Imports FloormapVS.Common.Enumerations
Imports FloormapVS.PlateFrameData
Imports FloormapVS.PlateFrameRecord
Imports FloormapVS.DrawAnnulars
Imports FloormapVS.DefaultValues
Imports FloormapVS.Form3
Imports FloormapVS.DrawTank
Imports FloormapVS.TankData
Imports System.Drawing.Color
Imports FloormapVS.DrawData
Imports FloormapVS.DrawGraphicData
Imports FloormapVS.PopulateControlData
Imports FloormapVS.Form21
Imports FloormapVS.Common.ColorControl
Imports FloormapVS.Form22
Imports MilaBex.ServerData

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Tank customisation (PictureBox17) shape editing: the press and drag state, the last mouse
    ''' position of a drag, the press point of a new line and the path used for hit tests.
    ''' </summary>
    Private ShapeMouseDown As Boolean
    ''' <summary>
    ''' MouseDown sets this only after a left press that hits an existing shape, and MouseUp clears
    ''' it. While it is True, MouseMove drags the selected shape, and ModifyShape overwrites a
    ''' non-line shape's position with MouseChangeX/MouseChangeY.
    ''' </summary>
    Private MouseDrawMove As Boolean
    ''' <summary>
    ''' Holds the previous mouse event of a drag, so each MouseMove applies only the movement since
    ''' the last event and not the total since the press.
    ''' </summary>
    Private PrevDrawMousePos As MouseEventArgs
    ''' <summary>
    ''' Holds the press point, which seeds the start point and position of a shape that is being
    ''' created.
    ''' </summary>
    Private StartLine As Point
    ''' <summary>
    ''' Each hit test reuses this field, disposing the previous path before building the next, so at
    ''' most one path object stays alive between calls.
    ''' </summary>
    Private pathHitTest As Drawing2D.GraphicsPath
    ''' <summary>
    ''' Only ModifyShape reads these, as the position it gives a non-line shape while a drag is in
    ''' progress.
    ''' </summary>
    Private MouseChangeX, MouseChangeY As Double
    ''' <summary>
    ''' Region and scale saved by SaveTempCoordinates and put back by LoadTempCoordinates.
    ''' </summary>
    Private CoorCentreX, CoorCentreY, CoorCtrlLeft, CoorCtrlRight, CoorCtrlWidth, CoorCtrlTop, CoorCtrlBottom, CoorCtrlHeight As Double
    ''' <summary>
    ''' These are saved and restored together with the region fields, so a temporary rescale such as
    ''' DrawingZoomBox leaves the scale as it found it.
    ''' </summary>
    Private TEMPScaledTotalMaxLength, TEMPScale As Double


    ''' <summary>
    ''' Only redraws a preview while a new shape is being placed or an existing one is being
    ''' dragged; every other move does nothing. Any exception is swallowed so that mouse tracking
    ''' never interrupts the form.
    ''' </summary>
    Private Sub PictureBox17_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox17.MouseMove
        Try
            Dim DrawObj As New DrawGraphicData
            DrawMouse = e
            If NewShape = True Then

                ' A new line keeps its start at the press point and follows the cursor with its
                ' end point, while other new shapes move as a whole to the cursor.
                If ShapeTemp.Type.ToString.ToLower = "line" Then
                    ShapeTemp.EndPointX = e.X
                    ShapeTemp.EndPointY = e.Y
                    DrawObj.ToXYRelatives(ShapeTemp, PictureBox17)
                    DrawObj.DrawShapesMove(PictureBox17, ShapeTemp, NewShape)
                Else
                    MouseDrawMove = False
                    ShapeTemp.XCoor = e.X
                    ShapeTemp.YCoor = e.Y
                    DrawObj.ToXYRelatives(ShapeTemp, PictureBox17)
                    Label96.Text = "X: " & e.X & "  Y: " & e.Y
                    DrawObj.DrawShapesMove(PictureBox17, ShapeTemp, NewShape)
                End If
            ElseIf (MouseDrawMove = True) Then
                Try
                    Dim MTankData As New TankData

                    ' ShapeIndex is one less than the array slot, so ShapeIndex + 1 is the shape
                    ' that MouseDown hit.
                    If Tank.shapes.Shapes(ShapeIndex + 1).Type.ToString.ToLower = "line" Then

                        ' Both ends move by the same delta: with the previous point at (100,50)
                        ' and the cursor now at (104,47), every coordinate shifts by +4 in X and
                        ' -3 in Y.
                        Tank.shapes.Shapes(ShapeIndex + 1).StartPointX += (e.X - PrevDrawMousePos.X)
                        Tank.shapes.Shapes(ShapeIndex + 1).StartPointY += (e.Y - PrevDrawMousePos.Y)
                        Tank.shapes.Shapes(ShapeIndex + 1).EndPointX += (e.X - PrevDrawMousePos.X)
                        Tank.shapes.Shapes(ShapeIndex + 1).EndPointY += (e.Y - PrevDrawMousePos.Y)
                        Label99.Text = "X:" & e.X - PrevDrawMousePos.X & ",  Y:" & e.Y - PrevDrawMousePos.Y
                        Drawline = True
                    Else
                        Tank.shapes.Shapes(ShapeIndex + 1).XCoor += (e.X - PrevDrawMousePos.X)
                        Tank.shapes.Shapes(ShapeIndex + 1).YCoor += (e.Y - PrevDrawMousePos.Y)
                        Label99.Text = "X:" & e.X - PrevDrawMousePos.X & ",  Y:" & e.Y - PrevDrawMousePos.Y
                    End If

                    DrawObj.ToXYRelatives(Tank.shapes.Shapes(ShapeIndex + 1), PictureBox17)
                    DrawObj.DrawShapesMove(PictureBox17, Tank.shapes.Shapes(ShapeIndex + 1), True)
                    DrawObj = Nothing
                    ' Storing the current event makes the next move's delta relative to this
                    ' point, so the steps add up to the whole drag without counting any part
                    ' twice.
                    PrevDrawMousePos = e
                    Drawline = False

                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Commits a new shape or finishes a drag or right-click, then always clears the press state,
    ''' so the next MouseDown starts fresh whatever happened here.
    ''' </summary>
    Private Sub PictureBox17_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox17.MouseUp
        ' Releases the cursor confinement that MouseDown set up.
        Cursor.Clip = Nothing
        Cursor.Current = Cursors.WaitCursor
        Drawline = False

        If NewShape = True Then 'user is creating a new shape
            Dim gr1 As Graphics = Graphics.FromImage(AppBMP)
            Dim gr2 As Graphics = PictureBox17.CreateGraphics
            Dim DrawObj As New DrawGraphicData
            Dim MTankData As New TankData
            Try
                ' ReDim Preserve with the old length as the new upper bound adds exactly one slot:
                ' a length of 3 becomes 4, and the new shape goes in slot 3.
                Dim Index As Integer = Tank.shapes.Shapes.Length
                ReDim Preserve Tank.shapes.Shapes(Index)
            Catch ex As Exception
                ' When the array does not exist yet, reading its Length throws, and a one-slot
                ' array is created instead.
                ReDim Tank.shapes.Shapes(0)

            End Try

            ShapeTemp.Filled = CheckBox11.Checked
            If ShapeTemp.Type.ToString.ToLower = "line" Then
                ShapeTemp.EndPointX = e.X
                ShapeTemp.EndPointY = e.Y
            End If
            ' The final settings (fill flag and, for a line, the release point as end point) are
            ' applied before the shape is stored in the last slot and drawn with all the others.
            Tank.shapes.Shapes(Tank.shapes.Shapes.Length - 1) = ShapeTemp
            DrawObj.ToXYRelatives(Tank.shapes.Shapes(Tank.shapes.Shapes.Length - 1), PictureBox17)
            DrawObj.DrawShapes(gr1, PictureBox17, False, False)
            gr2.DrawImage(AppBMP, 0, 0)
            gr1.Dispose()
            gr2.Dispose()
        Else
            ' A miss makes HitTest return -1 and ShapeIndex -2, so ShapeIndex + 1 is -1 and no
            ' menu appears; any hit, including slot 0, opens DrawMenu at the click point.
            If e.Button = Windows.Forms.MouseButtons.Right AndAlso (ShapeIndex + 1 >= 0) Then
                'Right click on a shape that exists
                Dim p As Point
                p = New Point
                p.X = e.X
                p.Y = e.Y
                ContextActive = True
                DrawMenu.Show(PictureBox17, p)
            End If
            If MouseDrawMove Then
                Dim temp As Boolean
                ' Picture references are switched off only for this redraw, and the user's setting
                ' is put back afterwards.
                temp = Show_Picture_references
                Show_Picture_references = False
                'If the user has clicked and moved a shape... redraw the map
                ReDrawShapePicture()
                Show_Picture_references = temp
            End If
        End If
        ' Clearing ShapeTemp and the flags ends both creation and drag mode, so later control
        ' edits go to the existing-shape paths.
        ShapeTemp = Nothing
        MouseDrawMove = False
        NewShape = False
        Cursor.Current = Cursors.Default
        ShapeMouseDown = False
    End Sub
    ''' <summary>
    ''' Starts a press. It confines the cursor, records the start point, hit-tests the shape list
    ''' and, on a left press over a shape, starts a drag and copies that shape's properties into the
    ''' editing controls.
    ''' </summary>
    Private Sub PictureBox17_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox17.MouseDown
        ' A second press before MouseUp has reset ShapeMouseDown is ignored, so a press with
        ' another button cannot restart the state in the middle of a drag.
        If ShapeMouseDown = False Then
            ShapeMouseDown = True
            ' Confining the cursor to the picture box's screen rectangle keeps every drag point
            ' inside the drawing area until MouseUp clears the clip.
            Cursor.Clip = PictureBox17.RectangleToScreen(PictureBox17.ClientRectangle)
            StartLine.X = e.X
            StartLine.Y = e.Y
            If NewShape = True Then
                Drawline = True
                ShapeTemp.StartPointX = StartLine.X
                ShapeTemp.StartPointY = StartLine.Y
                ShapeTemp.XCoor = StartLine.X
                ShapeTemp.YCoor = StartLine.Y
            End If
            ' This seeds the drag delta, so the first MouseMove measures from the press point.
            PrevDrawMousePos = e

            Dim Val As Integer = HitTest(e)
            Label99.Text = "Hit object " & Val
            ' HitTest returns the array slot, or -1 on a miss, and ShapeIndex is stored one lower:
            ' slot 3 gives ShapeIndex 2. Because of the Val > 0 test, slot 0 never starts a drag.
            ShapeIndex = Val - 1
            If Val > 0 Then
                ShapeTemp = Tank.shapes.Shapes(ShapeIndex + 1)
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    MouseDrawMove = True

                    ' The text controls are disabled here and enabled again further down only when
                    ' the hit shape is text.
                    TextBox21.Enabled = False
                    Label94.Enabled = False
                    Button31.Enabled = False

                    If ShapeTemp.Type.ToString.ToLower = "line" Then
                        Panel32.BackColor = ShapeTemp.LineColour
                        TextBox20.Text = ShapeTemp.LineWidth
                    ElseIf ShapeTemp.Type.ToString.ToLower = "square" Then
                        ' Setting these controls raises their changed events, so
                        ' TextBox17_TextChanged, TextBox18_TextChanged and
                        ' CheckBox11_CheckedChanged run and write the values back into the
                        ' selected shape.
                        TextBox17.Text = Measure_Display(ShapeTemp.Height)
                        TextBox18.Text = Measure_Display(ShapeTemp.Width)
                        DomainUpDown1.Select(ShapeTemp.Angle, 1)
                        DomainUpDown1.Text = ShapeTemp.Angle
                        ' A fill colour equal to Nothing stands for an unfilled shape;
                        ' CheckBox11_CheckedChanged writes Nothing in the same way when the fill
                        ' is switched off.
                        If ShapeTemp.FillColour = Nothing Then
                            CheckBox11.Checked = False
                        Else
                            'fill colour
                            CheckBox11.Checked = True
                            Panel31.BackColor = ShapeTemp.FillColour
                        End If
                        'Line colour
                        Panel32.BackColor = ShapeTemp.LineColour
                        TextBox20.Text = ShapeTemp.LineWidth
                    ElseIf ShapeTemp.Type.ToString.ToLower = "circle" Then
                        TextBox19.Text = ShapeTemp.Angle
                        If ShapeTemp.FillColour = Nothing Then
                            CheckBox11.Checked = False
                        Else
                            'fill colour
                            CheckBox11.Checked = True
                            Panel31.BackColor = ShapeTemp.FillColour
                        End If
                        'Line colour
                        Panel32.BackColor = ShapeTemp.LineColour
                        TextBox20.Text = ShapeTemp.LineWidth
                    ElseIf ShapeTemp.Type.ToString.ToLower = "manway" Then

                    ElseIf ShapeTemp.Type.ToString.ToLower = "text" Then
                        TextBox21.Enabled = True
                        Label94.Enabled = True
                        Button31.Enabled = True
                    End If

                    ' Draws the shapes straight onto the control surface and then paints AppBMP
                    ' over it at the origin.
                    Dim DrawObj As New DrawGraphicData
                    Dim g As Graphics = PictureBox17.CreateGraphics
                    DrawObj.DrawShapes(g, PictureBox17, False, False)
                    g.DrawImage(AppBMP, 0, 0)
                    g.Dispose()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the array slot of the shape under the mouse, or -1 when nothing is hit or an error
    ''' occurs. When NewShape is True no branch returns, so the function yields the Integer default
    ''' of 0.
    ''' </summary>
    Private Function HitTest(ByVal e As MouseEventArgs) As Integer

        Try
            If NewShape = False Then
                Dim mTankData As New TankData
                Dim i As Integer
                Dim p1 As New Point
                p1.X = e.X: p1.Y = e.Y
                Using G As Graphics = PictureBox17.CreateGraphics
                Dim DrawObj As New DrawGraphicData

                ' Searching from the end of the array backwards means that where shapes overlap,
                ' the one with the higher slot wins.
                For i = Tank.shapes.Shapes.Length - 1 To 0 Step -1
                    ' The path from the previous iteration is disposed before a new one replaces
                    ' it in the shared field.
                    If pathHitTest IsNot Nothing Then pathHitTest.Dispose()
                    pathHitTest = New Drawing2D.GraphicsPath
                    Dim Str As String = ""
                    If Tank.shapes.Shapes(i) IsNot Nothing Then
                        Str = Tank.shapes.Shapes(i).Type.ToLower()
                        Select Case Str
                            Case "line"
                                pathHitTest = DrawObj.LinePath(pathHitTest, PictureBox17, Tank.shapes.Shapes(i), CheckBox11.Checked)
                            Case "square"
                                pathHitTest = DrawObj.SquarePath(pathHitTest, PictureBox17, Tank.shapes.Shapes(i), CheckBox11.Checked)
                            Case "circle"
                                pathHitTest = DrawObj.CirclePath(pathHitTest, PictureBox17, Tank.shapes.Shapes(i), CheckBox11.Checked)
                            Case "text"
                                pathHitTest = DrawObj.TextPath(pathHitTest, PictureBox17, Tank.shapes.Shapes(i), CheckBox11.Checked)
                            Case "manway"
                                pathHitTest = DrawObj.ManwayPath(pathHitTest, PictureBox17, Tank.shapes.Shapes(i), CheckBox11.Checked)
                        End Select

                        If Str = "line" Then
                            ' On a hit, a red outline of the path is drawn directly on
                            ' PictureBox17 as selection feedback, and the slot is returned at
                            ' once.
                            If pathHitTest.IsVisible(p1, G) Then
                                'Redraw the objects without the previously selected object
                                PictureBox1.Image = CommonAtt.BMP
                                G.DrawPath(Pens.Red, pathHitTest)
                                DrawObj = Nothing
                                Return i
                            End If
                        ElseIf Str = "text" Then
                            ' Text shapes are selected without the red outline.
                            If pathHitTest.IsVisible(p1, G) Then
                                'Redraw the objects without the previously selected object
                                PictureBox1.Image = CommonAtt.BMP
                                DrawObj = Nothing
                                Return i
                            End If
                        Else
                            If CheckBox11.Checked Then
                                Dim r As New Region
                                If pathHitTest.IsVisible(p1, G) Then
                                    'Redraw the objects without the previously selected object
                                    PictureBox1.Image = CommonAtt.BMP
                                    G.DrawPath(Pens.Red, pathHitTest)
                                    DrawObj = Nothing
                                    Return i
                                End If
                            Else
                                If pathHitTest.IsVisible(p1, G) Then
                                    'Redraw the objects without the previously selected object
                                    PictureBox1.Image = CommonAtt.BMP
                                    G.DrawPath(Pens.Red, pathHitTest)
                                    DrawObj = Nothing
                                    Return i
                                End If
                            End If
                        End If
                    End If
                Next
                DrawObj = Nothing
                Return -1
                End Using
            End If
        Catch ex As Exception
            ' Any failure while building paths is reported as a miss (-1), so the caller treats it
            ' as a click on empty space.
            GC.Collect()
            Return -1
        End Try
    End Function
    Private Sub PictureBox11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox11.Click
    End Sub
    ''' <summary>
    ''' Applies a typed height either to the selected shape, followed by a full redraw, or to the
    ''' shape being created. Any exception from converting or drawing is swallowed.
    ''' </summary>
    Private Sub TextBox17_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox17.TextChanged
        Try
            If NewShape = False Then
                ' ShapeIndex >= 0 means array slot 1 or above; ModifyShape also returns early for
                ' lower indexes.
                If ShapeIndex >= 0 Then Tank.shapes.Shapes(ShapeIndex + 1).Height = Measure_ConvertToMM(TextBox17.Text)
                ModifyShape(ShapeIndex)
            Else
                'Height
                ShapeTemp.Height = Measure_ConvertToMM(TextBox17.Text)
                RefreshShapeModification(ShapeTemp, False)
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub TextBox18_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox18.TextChanged
        Try
            If NewShape = False Then
                If ShapeIndex >= 0 Then Tank.shapes.Shapes(ShapeIndex + 1).Width = Measure_ConvertToMM(TextBox18.Text)
                ModifyShape(ShapeIndex)

            Else
                'Width
                ShapeTemp.Width = Measure_ConvertToMM(TextBox18.Text)
                RefreshShapeModification(ShapeTemp, False)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Rejects an angle above 360 with a message before changing anything. Otherwise a new shape
    ''' takes Val as its angle, and an existing shape is redrawn through ModifyShape.
    ''' </summary>
    Private Sub AngleChanged(ByVal Val As Integer)
        Try

            ' With Option Strict Off, the selected item is compared as a number here.
            If DomainUpDown1.SelectedItem > 360 Then
                MsgBox("Angle ranges from 0 to 360 in degrees", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Milabex Inspection Mapping System")
                Exit Sub
            End If
            If NewShape = False Then
                ModifyShape(ShapeIndex)

            Else
                'Angle
                Try
                    ' If assigning Val fails, the angle falls back to 0 and the preview is still
                    ' refreshed.
                    ShapeTemp.Angle = Val
                Catch ex As Exception
                    ShapeTemp.Angle = 0
                End Try
                RefreshShapeModification(ShapeTemp, False)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Does nothing for a missing shape. Otherwise it shows AppBMP in PictureBox17 and draws the
    ''' shape list into that bitmap, passing RefreshAllShapes on to DrawShapes.
    ''' </summary>
    Private Sub RefreshShapeModification(ByVal shapeIn As Shape, ByVal RefreshAllShapes As Boolean)

        If shapeIn Is Nothing Then Exit Sub
        Dim DrawObj As New DrawGraphicData
        Dim g As Graphics = Graphics.FromImage(AppBMP)
        PictureBox17.Image = AppBMP
        PictureBox17.Update()
        DrawObj.DrawShapes(g, PictureBox17, RefreshAllShapes, False)
        g.Dispose()
    End Sub
    ''' <summary>
    ''' Turning the fill on enables the colour panel and copies its colour into the shape; turning
    ''' it off disables the panel and sets the fill to Nothing, meaning no fill. An existing shape
    ''' is redrawn with RefreshAllShapes True, a new shape with False.
    ''' </summary>
    Private Sub CheckBox11_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox11.CheckedChanged
        If NewShape = False Then 'user is modifying a shape
            Try
                Dim mTankData As New TankData
                If ShapeIndex < 0 Then Exit Sub
                If CheckBox11.Checked = True Then
                    Panel31.Enabled = True
                    ' The fill takes whatever colour Panel31 currently shows.
                    Tank.shapes.Shapes(ShapeIndex + 1).FillColour = Panel31.BackColor
                Else
                    Panel31.Enabled = False
                    Tank.shapes.Shapes(ShapeIndex + 1).FillColour = Nothing
                End If
                RefreshShapeModification(Tank.shapes.Shapes(ShapeIndex + 1), True)
            Catch
            End Try
        Else
            'Fill object
            Try
                If CheckBox11.Checked = True Then
                    Panel31.Enabled = True
                    ShapeTemp.FillColour = Panel31.BackColor
                Else
                    Panel31.Enabled = False
                    ShapeTemp.FillColour = Nothing
                End If
                RefreshShapeModification(ShapeTemp, False)

            Catch ex As Exception

            End Try
        End If

    End Sub
    ''' <summary>
    ''' Panel31 takes ColorDialog1.Color whichever button closes the dialog. An existing shape then
    ''' goes through ModifyShape, which only recolours a shape that already has a fill.
    ''' </summary>
    Private Sub Panel31_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel31.DoubleClick
        ColorDialog1.ShowDialog(Me)
        Panel31.BackColor = ColorDialog1.Color
        If NewShape = False Then
            'Modify the shape at index
            Try
                ModifyShape(ShapeIndex)
            Catch
            End Try
        Else
            Try
                'If the new shape has no Filled element, add it
                If CheckBox11.Checked Then
                    ' A new shape takes the colour only while the fill box is ticked, so picking a
                    ' colour alone does not make it filled.
                    ShapeTemp.FillColour = Panel31.BackColor
                End If
                RefreshShapeModification(ShapeTemp, False)
            Catch
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Sets the line colour from the dialog. For an existing shape the colour is written into its
    ''' array slot, ShapeTemp is pointed at that slot, and the shape is redrawn.
    ''' </summary>
    Private Sub Panel32_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel32.DoubleClick
        ColorDialog1.ShowDialog(Me)
        Panel32.BackColor = ColorDialog1.Color

        If NewShape = False Then
            'Modify the shape at index
            Try
                Dim mTankData As New TankData
                If ShapeIndex < 0 Then Exit Sub
                Tank.shapes.Shapes(ShapeIndex + 1).LineColour = Panel32.BackColor
                ShapeTemp = Tank.shapes.Shapes(ShapeIndex + 1)
                RefreshShapeModification(ShapeTemp, False)
            Catch
            End Try
        Else
            Try
                'If the new shape has no Line Colour element, add it
                ShapeTemp.LineColour = Panel32.BackColor
                RefreshShapeModification(ShapeTemp, False)
            Catch ex As Exception

            End Try
        End If

    End Sub


    ''' <summary>
    ''' Removes the shape that ShapeIndex names by shifting every later slot down one place and
    ''' shrinking the array by one. A ShapeIndex below 0 is ignored, so slot 0 is never deleted
    ''' here.
    ''' </summary>
    Private Sub DeleteShape(ByVal AtIndex As Integer)

        ' Converts ShapeIndex to the array slot; the AtIndex < 1 test rejects a miss (-2) and
        ' ShapeIndex -1.
        AtIndex += 1
        If AtIndex < 1 Then Exit Sub
        Dim mTankData As New TankData
        ' When the last slot is removed, shrinking alone is enough, since no later slot has to
        ' move.
        If AtIndex = Tank.shapes.Shapes.Length - 1 Then
            ReDim Preserve Tank.shapes.Shapes(Tank.shapes.Shapes.Length - 2)
        Else
            ' With 5 shapes and slot 2 deleted, slots 3 and 4 move to 2 and 3, and ReDim to upper
            ' bound 3 leaves 4 shapes.
            For i As Integer = AtIndex To Tank.shapes.Shapes.Length - 2
                Tank.shapes.Shapes(i) = Tank.shapes.Shapes(i + 1)
            Next
            ReDim Preserve Tank.shapes.Shapes(Tank.shapes.Shapes.Length - 2)
        End If

    End Sub
    ''' <summary>
    ''' Applies the current drag position and panel fill colour to the shape and rebuilds AppBMP
    ''' from BMPWithoutShapes, so old drawings of the shape do not stay on the image.
    ''' </summary>
    Private Sub ModifyShape(ByVal AtIndex As Integer)
        AtIndex += 1
        If AtIndex < 1 Then Exit Sub
        Dim MTankData As New TankData
        Dim DrawObj As New DrawGraphicData
        ' During a drag a non-line shape's position is set from MouseChangeX/MouseChangeY, while a
        ' line keeps its end points.
        If MouseDrawMove = True Then
            If Tank.shapes.Shapes(AtIndex).Type.ToString.ToLower <> "line" Then
                Tank.shapes.Shapes(AtIndex).XCoor = MouseChangeX
                Tank.shapes.Shapes(AtIndex).YCoor = MouseChangeY
            End If
        End If
        ' Only a shape that already has a fill colour is recoloured from Panel31, so this never
        ' turns an unfilled shape into a filled one.
        If AtIndex < Tank.shapes.Shapes.Length AndAlso Tank.shapes.Shapes(AtIndex).FillColour <> Nothing Then
            Tank.shapes.Shapes(AtIndex).FillColour = Panel31.BackColor
        End If
        ' When BMPWithoutShapes is missing, the model is still updated but nothing is redrawn.
        If BMPWithoutShapes IsNot Nothing Then
            PictureBox17.Image = Nothing
            AppBMP = BMPWithoutShapes.Clone
            Dim g As Graphics = Graphics.FromImage(AppBMP)
            DrawObj.DrawShapes(g, PictureBox17, False, False)
            g.Dispose()
            PictureBox17.Image = AppBMP
        End If

    End Sub

    ''' <summary>
    ''' Handles the Delete item of the shape context menu: it removes the shape that the right-click
    ''' selected and redraws the remaining shapes on a fresh copy of the shape-free background.
    ''' </summary>
    Private Sub MenuItem25_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem25.Click
        'Delete the shape at index ShapeIndex
        DeleteShape(ShapeIndex)
        PictureBox17.CreateGraphics().Dispose()
        ' Cloning BMPWithoutShapes gives a clean background, so the deleted shape disappears from
        ' the picture and is not just drawn over.
        AppBMP = BMPWithoutShapes.Clone
        Dim DrawObj As New DrawGraphicData
        Dim g As Graphics = Graphics.FromImage(AppBMP)
        DrawObj.DrawShapes(g, PictureBox17, NewShape, False)
        g.Dispose()
        PictureBox17.Image = AppBMP
        PictureBox17.Update()
    End Sub
    ''' <summary>
    ''' Sets the window caption from the edition flags: DEMO overrides everything; otherwise
    ''' TWO_THOUSAND_PLUS picks the product name and FULL_VERSION picks Full or Read-Only, followed
    ''' by the selected tab name and the version.
    ''' </summary>
    Private Sub Set_Title()
        If DEMO Then
            Me.Text = "Milabex Inspection Mapping System | DEMO"
        Else
            If TWO_THOUSAND_PLUS Then
                If FULL_VERSION Then
                    ' The Single 6.3F is turned into text by the & operator using the current
                    ' culture, so some regions show a comma as the decimal separator.
                    Me.Text = "Floormap 2000 Plus suite | Full Version | " & TabControl1.SelectedTab.Text & " | Version: " & 6.3F & " | "
                Else
                    Me.Text = "Floormap 2000 Plus suite | Read-Only Version | " & TabControl1.SelectedTab.Text & " | Version: " & 6.3F & " | "
                End If
            Else
                If FULL_VERSION Then
                    Me.Text = "Milabex Inspection Mapping System | Full Version | " & TabControl1.SelectedTab.Text & " | Version: " & 6.3F & " | "
                Else
                    Me.Text = "Milabex Inspection Mapping System | Read-Only Version | " & TabControl1.SelectedTab.Text & " | Version: " & 6.3F & " | "
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies the shared region coordinates, the scaled total maximum length and the scale into
    ''' this form's fields. There is only one save slot, so a second save before LoadTempCoordinates
    ''' overwrites the first.
    ''' </summary>
    Public Sub SaveTempCoordinates()
        Dim RegionCTemp As New RegionCoordinates
        CoorCentreX = RegionCoordinates.Coor.CentreX
        CoorCentreY = RegionCoordinates.Coor.CentreY
        CoorCtrlLeft = RegionCoordinates.Coor.CtrlLeft
        CoorCtrlHeight = RegionCoordinates.Coor.CtrlHeight
        CoorCtrlBottom = RegionCoordinates.Coor.CtrlBottom
        CoorCtrlRight = RegionCoordinates.Coor.CtrlRight
        CoorCtrlTop = RegionCoordinates.Coor.CtrlTop
        CoorCtrlWidth = RegionCoordinates.Coor.CtrlWidth

        TEMPScaledTotalMaxLength = CommonAtt.ScaledTotalMaxLength
        TEMPScale = CommonAtt.Scale
    End Sub
    ''' <summary>
    ''' Writes the values from the last SaveTempCoordinates back into RegionCoordinates.Coor and
    ''' CommonAtt; without an earlier save, the fields still hold their default zeros.
    ''' </summary>
    Public Sub LoadTempCoordinates()
        Dim RegionCTemp As New RegionCoordinates
        RegionCoordinates.Coor.CentreX = CoorCentreX
        RegionCoordinates.Coor.CentreY = CoorCentreY
        RegionCoordinates.Coor.CtrlLeft = CoorCtrlLeft
        RegionCoordinates.Coor.CtrlHeight = CoorCtrlHeight
        RegionCoordinates.Coor.CtrlBottom = CoorCtrlBottom
        RegionCoordinates.Coor.CtrlRight = CoorCtrlRight
        RegionCoordinates.Coor.CtrlTop = CoorCtrlTop
        RegionCoordinates.Coor.CtrlWidth = CoorCtrlWidth
        CommonAtt.ScaledTotalMaxLength = TEMPScaledTotalMaxLength
        CommonAtt.Scale = TEMPScale
    End Sub
    ''' <summary>
    ''' Draws the thumbnail at a fixed scale of 0.8 inside a save/restore pair, so the main view's
    ''' region and scale are unchanged afterwards.
    ''' </summary>
    Public Sub DrawingZoomBox()
        SaveTempCoordinates()
        CommonAtt.Scale = 0.8

        Try
            DrawThumbnail()
        Catch ex As Exception
        End Try
        ' This restore runs even when DrawThumbnail fails, because that exception is caught just
        ' above.
        LoadTempCoordinates()
    End Sub

    ''' <summary>
    ''' Renders the selected annular into PictureBox3, keeps copies of that image as PLATEBMP and
    ''' ReversableFrameBMP, and then redraws the horizontal and vertical scale boxes.
    ''' </summary>
    Public Sub DrawAnnularInPlateView()
        Dim DrawAnnulars As New DrawAnnulars()
        ' The track bar value is divided by 10 to give the drawing factor, so a value of 15 passes
        ' 1.5.
        PictureBox3.Image = DrawAnnulars.DrawAnnular(PictureBox3, (TrackBar12.Value / 10), CommonAtt.AnnularIndex, False, False).Clone()
        Dim g As System.Drawing.Graphics = PictureBox3.CreateGraphics
        ' PLATEBMP, ReversableFrameBMP and the displayed image are separate clones, so drawing on
        ' one of them does not change the others.
        CommonAttributes.PLATEBMP = PictureBox3.Image.Clone() 'Save the plate image
        ReversableFrameBMP = PLATEBMP.Clone() 'Have as 2 images in case user wants to click on the plate image
        PictureBox3.Image = PLATEBMP.Clone()
        PictureBox3.Refresh()
        g.Dispose()
        ' A failure while drawing the scales is ignored, and the plate image already shown stays
        ' in place.
        Try
            'draw resized + borders around annulars
            DrawAnnulars.DrawHScale(HorScaleBox)
            DrawAnnulars.DrawVScale(VerScaleBox)
            HorScaleBox.Update()
            VerScaleBox.Update()
        Catch ex As Exception
        End Try
    End Sub

End Class
