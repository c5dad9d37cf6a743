' Handles the drawing-customisation and edit-data controls of the main form. The shape buttons
' (line, square, circle, text, manway) each build a fresh pending ShapeTemp, set NewShape to True
' and enable only the attribute controls that suit that shape. The attribute handlers then either
' update ShapeTemp and call RefreshShapeModification while NewShape is True, or hand the selected
' shape to ModifyShape(ShapeIndex). MenuItem26 and the two radio buttons switch the Edit_Data tab
' between plate and annular editing through CommonAtt.DrawAnnularPlate, and Statbuttonmove keeps
' two overlay controls aligned to the right edge of PictureBox8.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "
    Friend WithEvents Panel55 As System.Windows.Forms.Panel
    Friend WithEvents ComboBox15 As System.Windows.Forms.ComboBox
    Friend WithEvents Edit_Data As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
#End Region
    Dim GB49Expanded As Boolean 'Used So Programmer can expand Group box 49 (add/inject defects)
    ''' <summary>
    ''' Shared across all Form1 instances; MenuItem26_Click clamps negative values to 0 and then
    ''' takes one off each to get EditRow and EditPlate.
    ''' </summary>
    Public Shared CurrentPlate, CurrentRow As Integer
    ''' <summary>
    ''' Selects the right margin used by Statbuttonmove: 82 pixels when True, 10 pixels when False.
    ''' </summary>
    Dim ShowLegend As Boolean
    ''' <summary>
    ''' Pending shape built by the shape buttons; TextBox20_TextChanged also assigns it from the
    ''' shapes array when an existing shape's width changes.
    ''' </summary>
    Dim ShapeTemp As Shape
    ''' <summary>
    ''' Routes attribute changes: True sends them to ShapeTemp and RefreshShapeModification, False
    ''' sends them to ModifyShape(ShapeIndex).
    ''' </summary>
    Dim NewShape As Boolean
    ''' <summary>
    ''' Shapes are read at ShapeIndex + 1 in the shapes array; a negative value means no shape, and
    ''' Button21 and TextBox20 both test for it.
    ''' </summary>
    Dim ShapeIndex As Integer


    ''' <summary>
    ''' Previews the selected shape by outlining its path in red on PictureBox17.
    ''' </summary>
    Private Sub Button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button21.Click
        If ShapeIndex >= 0 Then
            Dim dgd As New DrawGraphicData
            Dim Td As New TankData
            Dim ShapePath As New System.Drawing.Drawing2D.GraphicsPath
            Dim sType As String = TankData.Tank.shapes.Shapes(X + 1).Type.ToLower
            Dim gr As New System.Drawing.Drawing2D.GraphicsPath
            PictureBox17.CreateGraphics()
            ' The type string is lower-cased first, so "Line" and "Square" set by the shape
            ' buttons still match; any other type, such as "text" or "manway", falls to Case Else
            ' and leaves ShapePath empty, so nothing is outlined.
            Select Case sType
                Case "line"
                    ShapePath = dgd.LinePath(ShapePath, PictureBox17, TankData.Tank.shapes.Shapes(ShapeIndex + 1), CheckBox11.Checked)
                Case "square"
                    ShapePath = dgd.SquarePath(ShapePath, PictureBox17, TankData.Tank.shapes.Shapes(ShapeIndex + 1), CheckBox11.Checked)
                Case "circle"
                    ShapePath = dgd.CirclePath(ShapePath, PictureBox17, TankData.Tank.shapes.Shapes(ShapeIndex + 1), CheckBox11.Checked)
                Case Else

            End Select
            ' Drawn straight onto a CreateGraphics surface rather than into the image, so the
            ' outline stays only until PictureBox17 next repaints.
            PictureBox17.CreateGraphics.DrawPath(System.Drawing.Pens.Red, ShapePath)
        End If

    End Sub

    ''' <summary>
    ''' Radius edits for a circle: an existing shape is handed to ModifyShape, a pending one has its
    ''' radius replaced and is redrawn.
    ''' </summary>
    Private Sub TextBox19_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox19.TextChanged
        Try
            If NewShape = False Then
                ModifyShape(ShapeIndex)
            Else
                ' Text that cannot be converted throws, and the empty Catch swallows it, so the
                ' radius keeps its last good value while the user is part-way through typing.
                ShapeTemp.Radius = Measure_ConvertToMM(TextBox19.Text)
                RefreshShapeModification(ShapeTemp, False)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Line-width edits for the selected or pending shape.
    ''' </summary>
    Private Sub TextBox20_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox20.TextChanged
        Try
            If NewShape = False Then
                Dim Td As New TankData
                If ShapeIndex < 0 Then
                    Exit Sub
                End If
                ' Bounds check for the ShapeIndex + 1 lookup: with ShapeIndex 2 and an array
                ' length of 4, Shapes(3) is updated; with a length of 3 the box is just reset to
                ' "1".
                If TankData.Tank.shapes.Shapes.Length > ShapeIndex + 1 Then
                    Try
                        TankData.Tank.shapes.Shapes(ShapeIndex + 1).LineWidth = Convert.ToInt32(TextBox20.Text)
                    Catch ex As Exception
                        ' Non-integer text falls back to width 1; writing "1" back raises
                        ' TextChanged again, and that second pass converts cleanly.
                        TankData.Tank.shapes.Shapes(ShapeIndex + 1).LineWidth = 1
                        TextBox20.Text = "1"
                    End Try
                    ShapeTemp = TankData.Tank.shapes.Shapes(ShapeIndex + 1) 'Shapeindex is the next structure in array 
                    ModifyShape(ShapeIndex)

                Else
                    TextBox20.Text = "1"
                End If
            Else
                ' For a pending shape there is no fallback: bad text throws to the outer empty
                ' Catch and the width is left unchanged.
                ShapeTemp.LineWidth = Convert.ToInt32(TextBox20.Text)
                RefreshShapeModification(ShapeTemp, False)

            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button31.Click
        ' Used to set the font of text - see text button above
        Dim result = FontDialog1.ShowDialog(FormParent)
        If (result = System.Windows.Forms.DialogResult.OK) Then
            Try
                CommonAtt.font = FontDialog1.Font
            Catch ex As Exception

            End Try
        End If


    End Sub

    Private Sub Panel32_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel32.Paint

    End Sub

    ''' <summary>
    ''' Double-clicking the text-colour panel opens a colour dialog and applies the colour to the
    ''' selected or pending shape.
    ''' </summary>
    Private Sub Panel33_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel33.DoubleClick

        ' The dialog result is not checked, so Cancel still copies ColorDialog1.Color, which is
        ' the last colour chosen, onto the panel.
        ColorDialog1.ShowDialog(FormParent)
        Panel33.BackColor = ColorDialog1.Color
        Try
            If NewShape = False Then

                ' For an existing shape only the panel colour changes here;
                ' ModifyShape(ShapeIndex) is left to apply it, and ShapeTemp is untouched.
                ModifyShape(ShapeIndex)

            Else
                Try
                    ShapeTemp.TextColour = Panel33.BackColor

                    RefreshShapeModification(ShapeTemp, False)
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try


    End Sub

    Private Sub TrackBar11_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar11.Scroll

    End Sub

    Private Sub TrackBar11_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrackBar11.MouseUp

    End Sub

    Private Sub TrackBar10_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrackBar10.MouseUp

    End Sub

    Private Sub PictureBox3_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox3.MouseWheel

    End Sub

    Private Sub TextBox7_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox7.TextChanged
    End Sub

    Private Sub TabControl1_RightToLeftChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.RightToLeftChanged

    End Sub

    Private Sub TextBox5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged

    End Sub

    Private Sub TextBox4_LocationChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.LocationChanged

    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub

    ''' <summary>
    ''' On Enter, the whole-number text is converted to millimetres and pushed into TrackBar14
    ''' before the X annular offset is applied and the tank redrawn.
    ''' </summary>
    Private Sub TextBox5_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyUp
        Try
            If e.KeyCode = Keys.Enter Then
                ' Convert.ToInt32 rejects text such as "12.5", and the TrackBar.Value setter
                ' throws for values outside its Minimum..Maximum range; either failure skips the
                ' offset and redraw.
                TrackBar14.Value = Measure_ConvertToMM(Convert.ToInt32(TextBox5.Text))
                ModifyXAnnularOffset()
                DrawTank()

            End If
        Catch ex As Exception
            ' Restores the box to the trackbar's current value so the two never disagree after bad
            ' input.
            TextBox5.Text = TrackBar14.Value
        End Try

    End Sub

    ''' <summary>
    ''' Same Enter handling as TextBox5, but for the Y annular offset through TrackBar13.
    ''' </summary>
    Private Sub TextBox4_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyUp
        Try
            If e.KeyCode = Keys.Enter Then
                TrackBar13.Value = Measure_ConvertToMM(Convert.ToInt32(TextBox4.Text))
                ModifyYAnnularOffset()
                DrawTank()
            End If
        Catch ex As Exception
            TextBox4.Text = TrackBar13.Value
        End Try
    End Sub

    Private Sub TrackBar1_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrackBar1.MouseWheel

    End Sub

    ''' <summary>
    ''' Size-limit changes re-run the overlay layout; only this handler also redraws the tank.
    ''' </summary>
    Private Sub Form1_MaximumSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MaximumSizeChanged
        Statbuttonmove()
        DrawTank()
    End Sub

    ''' <summary>
    ''' Only the pending shape's text is updated; nothing is redrawn and ModifyShape is not called.
    ''' </summary>
    Private Sub TextBox21_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox21.TextChanged
        Try
            ShapeTemp.Text = TextBox21.Text
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Form1_MaximizedBoundsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MaximizedBoundsChanged
        Statbuttonmove()

    End Sub

    Private Sub Form1_MinimumSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MinimumSizeChanged
        Statbuttonmove()
    End Sub

    ''' <summary>
    ''' Right-aligns Button27 and GroupBox24 inside PictureBox8. For example, with a width of 800
    ''' and a button 75 wide, Button27.Left becomes 643 with the legend shown and 715 without it.
    ''' </summary>
    Sub Statbuttonmove()

        If ShowLegend = True Then ' Dont move as much
            Button27.Left = PictureBox8.Width - Button27.Width - 82
            GroupBox24.Left = PictureBox8.Width - GroupBox24.Width - 82

        Else 'Move more
            Button27.Left = PictureBox8.Width - Button27.Width - 10
            GroupBox24.Left = PictureBox8.Width - GroupBox24.Width - 10
        End If
    End Sub

    ''' <summary>
    ''' Starts a pending line: only the line colour and width controls are enabled afterwards.
    ''' </summary>
    Private Sub Button32_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button32.Click
        HideDrawingAttributes()
        TextBox21.Enabled = False
        Label94.Enabled = False
        Button31.Enabled = False
        ' A new Shape replaces any previous pending shape, so unsaved attributes of that shape are
        ' discarded.
        ShapeTemp = New Shape
        ShapeTemp.LineColour = Panel32.BackColor
        ShapeTemp.Type = "Line"
        Try
            ' Width comes from TextBox20; non-integer text falls back to 1 and the box is
            ' corrected to match.
            ShapeTemp.LineWidth = Convert.ToInt32(TextBox20.Text)
        Catch ex As Exception
            ShapeTemp.LineWidth = 1
            TextBox20.Text = "1"
        End Try
        NewShape = True
        Label100.Enabled = True
        Panel32.Enabled = True
        TextBox20.Enabled = True
        Label103.Enabled = True


    End Sub

    ''' <summary>
    ''' Disables every drawing-attribute control; each shape button then re-enables the subset it
    ''' needs. The text box, its label and the font button are not included, so callers set those
    ''' themselves.
    ''' </summary>
    Private Sub HideDrawingAttributes()
        Panel34.Enabled = False
        Label101.Enabled = False
        DomainUpDown1.Enabled = False
        Panel31.Enabled = False
        CheckBox11.Enabled = False
        Label100.Enabled = False
        Panel32.Enabled = False
        TextBox20.Enabled = False
        Label103.Enabled = False
        Label102.Enabled = False
        TextBox19.Enabled = False
        Label104.Enabled = False
        Panel33.Enabled = False


    End Sub
    ''' <summary>
    ''' Starts a pending square with size, angle, fill and line attributes taken from the current
    ''' control values.
    ''' </summary>
    Private Sub Button33_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button33.Click
        HideDrawingAttributes()
        TextBox21.Enabled = False
        Label94.Enabled = False
        Button31.Enabled = False
        ShapeTemp = New Shape

        Try
            ' Width and height fall back to 100 mm each, and the box is rewritten through
            ' Measure_Display so it shows that value in display units.
            ShapeTemp.Width = Measure_ConvertToMM(TextBox18.Text)
        Catch ex As Exception
            ShapeTemp.Width = 100
            TextBox18.Text = Measure_Display(100).ToString
        End Try
        Try
            ShapeTemp.Height = Measure_ConvertToMM(TextBox17.Text)
        Catch ex As Exception
            ShapeTemp.Height = 100
            TextBox17.Text = Measure_Display(100).ToString
        End Try

        ' A fill colour is set only while CheckBox11 is checked; otherwise FillColour is cleared
        ' to Nothing.
        If CheckBox11.Checked = True Then
            ShapeTemp.FillColour = Panel31.BackColor
        Else
            ShapeTemp.FillColour = Nothing
        End If
        ShapeTemp.LineColour = Panel32.BackColor
        Try
            ' Angle text that is not an integer, such as "45.5", gives an angle of 0.
            ShapeTemp.Angle = Convert.ToInt32(DomainUpDown1.Text)
        Catch ex As Exception
            ShapeTemp.Angle = 0
        End Try

        ' Capitalised here; Button21 lower-cases the type, so it still matches "square".
        ShapeTemp.Type = "Square"
        NewShape = True
        Panel34.Enabled = True
        Label101.Enabled = True
        DomainUpDown1.Enabled = True
        Panel31.Enabled = True
        CheckBox11.Enabled = True
        Label100.Enabled = True
        Panel32.Enabled = True
        TextBox20.Enabled = True
        Label103.Enabled = True
    End Sub

    ''' <summary>
    ''' Starts a pending circle with fill, line and radius controls enabled.
    ''' </summary>
    Private Sub Button35_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button35.Click
        HideDrawingAttributes()

        TextBox21.Enabled = False
        Label94.Enabled = False
        Button31.Enabled = False
        ShapeTemp = New Shape
        If CheckBox11.Checked = True Then
            ShapeTemp.FillColour = Panel31.BackColor
        Else
            ShapeTemp.FillColour = Nothing
        End If

        ' A radius of 0 is replaced by 100 mm in the box. NewShape is set only further down, so
        ' the TextChanged event raised here is routed by the value NewShape held before this
        ' click.
        Try
            If Convert.ToDouble(TextBox19.Text) = 0 Then
                TextBox19.Text = Measure_Display(100)
            End If
        Catch ex As Exception
        End Try
        Try
            ' Text that cannot be converted falls back to a 100 mm radius and the box is rewritten
            ' to match.
            ShapeTemp.Radius = Measure_ConvertToMM(TextBox19.Text)
        Catch ex As Exception
            ShapeTemp.Radius = 100
            TextBox19.Text = Measure_Display(100)
        End Try
        ShapeTemp.LineColour = Panel32.BackColor
        ShapeTemp.Type = "circle"
        NewShape = True
        Panel31.Enabled = True
        CheckBox11.Enabled = True
        Label100.Enabled = True
        Panel32.Enabled = True
        TextBox20.Enabled = True
        Label103.Enabled = True

        Label102.Enabled = True
        TextBox19.Enabled = True

    End Sub

    ''' <summary>
    ''' Starts a pending text shape: only the text box, font button and text-colour panel are
    ''' enabled.
    ''' </summary>
    Private Sub Button36_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button36.Click
        HideDrawingAttributes()
        TextBox21.Enabled = True
        Label94.Enabled = True
        Button31.Enabled = True
        ShapeTemp = New Shape
        ShapeTemp.Type = "text"
        ShapeTemp.TextColour = Panel33.BackColor
        Try
            ' The angle is read from DomainUpDown1 even though HideDrawingAttributes has just
            ' disabled it, so the text shape takes whatever angle was last entered there.
            ShapeTemp.Angle = Convert.ToInt32(DomainUpDown1.Text)
        Catch ex As Exception
            ShapeTemp.Angle = 0
        End Try
        ' Uses whatever font was last picked through Button31.
        ShapeTemp.TextFont = CommonAtt.font
        ShapeTemp.Text = TextBox21.Text
        NewShape = True
        Label104.Enabled = True
        Panel33.Enabled = True

    End Sub

    ''' <summary>
    ''' Builds a pending shape exactly like Button33, differing only in its type string, "manway".
    ''' </summary>
    Private Sub Button37_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button37.Click
        HideDrawingAttributes()

        TextBox21.Enabled = False
        Label94.Enabled = False
        Button31.Enabled = False
        ShapeTemp = New Shape

        Try
            ShapeTemp.Width = Measure_ConvertToMM(TextBox18.Text)
        Catch ex As Exception
            ShapeTemp.Width = 100
            TextBox18.Text = Measure_Display(100).ToString
        End Try
        Try
            ShapeTemp.Height = Measure_ConvertToMM(TextBox17.Text)
        Catch ex As Exception
            ShapeTemp.Height = 100
            TextBox17.Text = Measure_Display(100).ToString
        End Try

        If CheckBox11.Checked = True Then
            ShapeTemp.FillColour = Panel31.BackColor
        Else
            ShapeTemp.FillColour = Nothing
        End If
        ShapeTemp.LineColour = Panel32.BackColor
        Try
            ShapeTemp.Angle = Convert.ToInt32(DomainUpDown1.Text)
        Catch ex As Exception
            ShapeTemp.Angle = 0
        End Try

        ' Button21 has no case for "manway", so previewing this type draws nothing.
        ShapeTemp.Type = "manway"
        NewShape = True
        Panel34.Enabled = True
        Label101.Enabled = True
        DomainUpDown1.Enabled = True
        Panel31.Enabled = True
        CheckBox11.Enabled = True
        Label100.Enabled = True
        Panel32.Enabled = True
        TextBox20.Enabled = True
        Label103.Enabled = True
    End Sub

    ''' <summary>
    ''' Shows Form3 modally as a form owned by this one, with the same icon.
    ''' </summary>
    Private Sub Button38_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button38.Click
        Dim Form_info As New Form3
        AddOwnedForm(Form_info)
        Form_info.Icon = Me.Icon
        Form_info.ShowDialog()
    End Sub

    ''' <summary>
    ''' MenuItem26 (Edit Data) is offered only when FULL_VERSION is True.
    ''' </summary>
    Private Sub PlateMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlateMenu.Popup
        If FULL_VERSION = True Then
            MenuItem26.Visible = True
        Else
            MenuItem26.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Opens the Edit_Data tab for either the locked annular or the current plate, depending on
    ''' CommonAtt.DrawAnnularPlate.
    ''' </summary>
    Private Sub MenuItem26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem26.Click
        Try
            If FULL_VERSION = True Then
                If CommonAtt.DrawAnnularPlate = True Then

                    ' The trackbar holds tenths, so a value of 6 gives a scale of 0.6.
                    CommonAtt.EditPlateScale = (TrackBar22.Value / 10)
                    CommonAtt.AnnularScale = TrackBar22.Value / 10


                    ' Checking the radio button raises RadioButton20_CheckedChanged when it was
                    ' not already checked; AnnularIndex is set from the lock only afterwards.
                    RadioButton20.Checked = True
                    CommonAtt.AnnularIndex = CommonAtt.AnnularIndexLock 'Added so that can set defects on high lighted annular

                    Dim EditDataAnn As New EditData
                    EditDataAnn.FillPlateData()
                    EditDataAnn.FillAnnularComboEditData(False)
                    ' The combo index is zero-based and its text one-based: a lock of 2 selects
                    ' index 2 and shows "3". Changing SelectedIndex also runs
                    ' ComboBox9_SelectedIndexChanged, which redraws the annular at scale 0.6.
                    ComboBox9.SelectedIndex = CommonAtt.AnnularIndexLock
                    ComboBox9.Text = CommonAtt.AnnularIndexLock + 1


                    Try
                        ' Start corner 2 shows "Bottom - Left" and 3 shows "Bottom - Right"; other
                        ' values leave ComboBox5 unchanged, and an index past the array defaults
                        ' to "Bottom - Left".
                        If CommonAtt.AnnularIndex < TankData.Annular_tracks.Annular.Length Then
                            Select Case TankData.Annular_tracks.Annular(CommonAtt.AnnularIndex).StartCorner
                                Case 2
                                    ComboBox5.Text = "Bottom - Left"
                                Case 3
                                    ComboBox5.Text = "Bottom - Right"
                                Case Else
                            End Select
                        Else
                            ComboBox5.Text = "Bottom - Left"

                        End If
                    Catch ex As Exception
                    End Try
                    Dim DAn As New DrawAnnulars
                    PictureBox10.Image = DAn.DrawAnnular(PictureBox10, TrackBar22.Value / 10, CommonAtt.AnnularIndex, True, False)


                Else
                    ' Plate branch: the scale comes from TrackBar20 in tenths, and RadioButton19
                    ' switches the tab to plate mode.
                    CommonAtt.EditPlateScale = (TrackBar20.Value / 10)
                    RadioButton19.Checked = True

                    Dim EditData As New EditData
                    EditData.FillRowComboEditData()
                    Try
                        ' CurrRow is one-based. A value of 0 gives -1, which ComboBox accepts as
                        ' no selection; a value beyond the item count throws, and the first row is
                        ' selected instead.
                        ComboBox7.SelectedIndex = CommonAtt.CurrRow - 1

                    Catch ex As Exception
                        ComboBox7.SelectedIndex = 0

                    End Try

                    EditData.FillPlateComboEditData()
                    Try
                        ComboBox6.SelectedIndex = CommonAtt.CurrPlate - 1
                    Catch ex As Exception
                        ComboBox6.SelectedIndex = 0
                    End Try


                    Dim DP As New DrawPlate
                    ' Negative values are clamped before the one-based to zero-based shift:
                    ' CurrentRow 3 gives EditRow 2, and CurrentRow 0 gives EditRow -1.
                    If CurrentRow < 0 Then CurrentRow = 0
                    If CurrentPlate < 0 Then CurrentPlate = 0
                    EditRow = CurrentRow - 1
                    EditPlate = CurrentPlate - 1
                    DP.DrawEditPlate(EditRow, EditPlate, PictureBox10, CommonAtt.EditPlateScale, False)
                    EditData.FillPlateData()
                    ' When RowPlateText is False, Panel55 is shown and ComboBox15 displays the
                    ' single number that RowPlateNumberingClass derives from the current row and
                    ' plate.
                    If CommonAtt.RowPlateText Then

                        Panel55.Visible = False
                    Else
                        Panel55.Visible = True
                        ComboBox15.Text = RowPlateNumberingClass.RowPlateToNumber(CommonAtt.CurrRow, CommonAtt.CurrPlate)


                    End If



                End If

                ' The tab is selected by its Name, "Edit_Data"; DoEvents then lets the queued
                ' repaints run before the handler returns.
                TabControl1.SelectTab("Edit_Data")
                Application.DoEvents()

            Else
                ' The status text is shown and paint_Read_Only is called whenever FULL_VERSION is
                ' False.
                StatusBar1.Panels(0).Text = "Edit Data facility only available in read only version"
                Call paint_Read_Only()
            End If
        Catch ex As Exception


        End Try

    End Sub

    Private Sub ComboBox6_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox6.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Key releases on TrackBar12 are ignored until CommonAtt.LoadFlag is set; after that, each
    ''' release calls Zoom(True) on a new a2DPlate.
    ''' </summary>
    Private Sub TrackBar12_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TrackBar12.KeyUp
        If CommonAtt.LoadFlag = False Then Exit Sub


        Dim drFrm As New a2DPlate
        drFrm.Zoom(True)

    End Sub

    ''' <summary>
    ''' Opens the annular-condition form modelessly, centred on screen, with its title built from
    ''' AnnularNumber.
    ''' </summary>
    Private Sub MenuItem27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem27.Click
        Dim frm As New Annular_Condition
        frm.Text = "Set Condition of annular " & AnnularNumber
        frm.Owner = Me

        frm.Icon = Me.Icon
        frm.StartPosition = FormStartPosition.CenterScreen

        frm.Show()
    End Sub

    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged

    End Sub

    Private Sub PictureBox1_DockChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.DockChanged
    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both check and uncheck, so the work runs only for the button that
    ''' became checked.
    ''' </summary>
    Private Sub RadioButton19_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton19.CheckedChanged

        If RadioButton19.Checked = True Then
            SetRangeForDatum()
            Panel36.Enabled = True
            Panel38.Enabled = False
            ComboBox3.Enabled = True
            ComboBox4.Enabled = True
            Panel63.Visible = True
            Label57.Enabled = True
            Label58.Enabled = True
            GroupBox9.Enabled = True
            GroupBox10.Enabled = True
            GroupBox26.Enabled = True
            CommonAtt.DrawAnnularPlate = False
            Try
                ' EditPlate takes the zero-based plate index straight from ComboBox6 before the
                ' edit view is reset.
                EditPlate = ComboBox6.SelectedIndex
                ResetView_Edit()
            Catch ex As Exception

            End Try


        End If
    End Sub

    ''' <summary>
    ''' Annular mode: plate-only controls are disabled, the defect and annular group boxes are
    ''' enabled, and CommonAtt.DrawAnnularPlate is set to True.
    ''' </summary>
    Private Sub RadioButton20_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton20.CheckedChanged
        If RadioButton20.Checked = True Then
            SetRangeForDatum()
            Panel38.Enabled = True
            Panel36.Enabled = False
            ComboBox3.Enabled = False
            ComboBox4.Enabled = False
            Panel63.Visible = False
            Label57.Enabled = False
            Label58.Enabled = False
            GroupBox26.Enabled = False
            GroupBox49.Enabled = True
            Button49.Enabled = True
            GroupBox30.Enabled = True
            Button62.Enabled = True
            Application.DoEvents()
            Application.DoEvents()
            ' The annular scale is reset from TrackBar22 in tenths, for example 8 gives 0.8.
            CommonAtt.AnnularScale = TrackBar22.Value / 10
            CommonAtt.DrawAnnularPlate = True
            Try
                Dim EditData As New EditData
                EditData.FillAnnularComboEditData(False)

                ResetView_Edit()
            Catch ex As Exception

            End Try
            UpdatePlateViewAnnularInformation()




        End If
    End Sub

    ''' <summary>
    ''' Choosing another annular resets CommonAtt's scale to 0.6 and its view origin to 0,0, updates
    ''' the annular information, redraws PictureBox10 at the TrackBar22 scale and refreshes the
    ''' plate data.
    ''' </summary>
    Private Sub ComboBox9_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        Dim DAn As New DrawAnnulars
        Dim gr As Drawing.Graphics = PictureBox10.CreateGraphics
        CommonAtt.AnnularIndex = ComboBox9.SelectedIndex
        CommonAtt.AnnularScale = 0.6
        CommonAtt.AnnularViewX = 0
        CommonAtt.AnnularViewY = 0
        UpdatePlateViewAnnularInformation()
        PictureBox10.Image = DAn.DrawAnnular(PictureBox10, TrackBar22.Value / 10, CommonAtt.AnnularIndex, True, False)

        Dim EditData As New EditData
        EditData.FillPlateData()
        ResetView_Edit()

    End Sub

    ''' <summary>
    ''' Enters polygon-defect entry: the group box is expanded through Button49 if needed, the scale
    ''' trackbar and GroupBox9 are locked, and the cursor becomes a crosshair.
    ''' </summary>
    Private Sub MenuItem28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem28.Click
        If GB49Expanded = False Then
            Button49.PerformClick()

        End If
        GroupBox9.Enabled = False
        TrackBar22.Enabled = False
        CommonAtt.SingleDefect = False
        Panel28.Visible = False
        PictureBox10.Cursor = System.Windows.Forms.Cursors.Cross
        CommonAtt.NewPolygon = True
        ' ReDim without Preserve leaves a one-element array, discarding any points from the
        ' previous polygon.
        ReDim CommonAtt.PolygonPoints(0)

    End Sub

End Class
