' Drives the edit-plate view, the tank views and the picture references attached to plates and
' annulars: resetting pan and zoom, redrawing, showing or hiding references, and adding, opening
' or deleting them. Most handlers write shared settings in CommonAtt (offsets, scales, the current
' annular index, the show-references flag) and then call a drawing routine that reads them, so
' those settings must be in place before the redraw. A reference is found by passing the stored
' mouse position to DrawPlate.CheckPicturePolygon, and a non-negative result indexes the
' Real_Pictures arrays for the current row and plate, or ring and annular. Opening a reference
' builds a path under the user-profile temp folder and either hands a .pdf to the shell or loads
' the image into a Real_Representation window. Nearly every handler catches and discards
' exceptions, so a failing step silently ends that handler.
Imports System.Math
Imports System.Drawing
Imports System.IO
Imports System.Security.Policy
Imports System.Environment
Imports System.Windows.Forms
Imports System.Data.SqlClient


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that the Handles clause on CheckBox15_CheckedChanged can bind to the
    ''' control.
    ''' </summary>
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents CheckBox15 As CheckBox

    ''' <summary>
    ''' Resets pan and zoom of whichever edit view is active.
    ''' </summary>
    Private Sub Button59_Click(sender As Object, e As EventArgs) Handles Button59.Click
        ResetView_Edit()

    End Sub

    ''' <summary>
    ''' RadioButton20 chooses between the annular view and the plate view; any error from either
    ''' reset is discarded.
    ''' </summary>
    Public Sub ResetView_Edit()
        Try
            If RadioButton20.Checked = True Then 'annulars
                ResetAnnularView_Edit()
            Else
                ResetPlateView_Edit()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clears the pan offsets and the stored drag positions, moves the zoom trackbar back to 6,
    ''' writes the resulting scale into both EditPlateScale and AnnularScale, switches to annular
    ''' mode and redraws PictureBox10.
    ''' </summary>
    Sub ResetAnnularView_Edit()
        Common.CommonAtt.EditOffsetX = 0
        CommonAtt.EditOffsety = 0
        pathChangeMouseX = 0
        pathChangeMouseY = 0
        CurrEditMouseX = 0
        CurrEditMouseY = 0
        EditMouseDown = False

        TrackBar22.Value = 6
        ' The / operator on two integers gives a Double in VB, so 6 / 10 yields 0.6 rather than 0.
        Dim scale As Double = TrackBar22.Value / 10
        CommonAtt.EditPlateScale = scale
        CommonAtt.AnnularScale = TrackBar22.Value / 10
        CommonAtt.DrawAnnularPlate = True

        Try
            ' DrawAnnular sets the picture box image itself; the Graphics object is only passed
            ' through and is disposed straight afterwards.
            Dim g As Graphics = PictureBox10.CreateGraphics()
            DrawAnnular(g, PictureBox10, True)
            g.Dispose()
        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Same reset for a single plate, using TrackBar20. AnnularScale and DrawAnnularPlate are left
    ''' untouched, and the plate named by EditRow and EditPlate is redrawn at scale 0.6.
    ''' </summary>
    Sub ResetPlateView_Edit()
        CommonAtt.EditOffsetX = 0
        CommonAtt.EditOffsety = 0
        pathChangeMouseX = 0
        pathChangeMouseY = 0
        CurrEditMouseX = 0
        CurrEditMouseY = 0
        EditMouseDown = False
        TrackBar20.Value = 6
        Dim scale As Double = TrackBar20.Value / 10
        CommonAtt.EditPlateScale = scale
        Dim DP As New DrawPlate
        DP.DrawEditPlate(EditRow, EditPlate, PictureBox10, CommonAtt.EditPlateScale, False)

    End Sub
    Private Sub PictureBox10_Disposed(sender As Object, e As EventArgs) Handles PictureBox10.Disposed

    End Sub

    ''' <summary>
    ''' Disables the annular controls, hides Panel28 and starts a new polygon: crosshair cursor,
    ''' NewPolygon set, and the point list reset.
    ''' </summary>
    Private Sub Button60_Click(sender As Object, e As EventArgs) Handles Button60.Click
        Try
            GroupBox9.Enabled = False
            TrackBar22.Enabled = False
            CommonAtt.SingleDefect = False
            Panel28.Visible = False

            VisibleDisableEditPlateMenu(False)
            CommonAtt.SingleDefect = False

            Dim a As New AnnularStruct
            PictureBox10.Cursor = Cursors.Cross
            CommonAtt.NewPolygon = True
            ' An array declared with upper bound 0 holds exactly one element, a default Point.
            CommonAtt.PolygonPoints = New Drawing.Point(0) {}

            ' Leaves early when either coordinate box is blank. VB's Or evaluates both sides,
            ' which is harmless here because both sides are plain text reads.
            If TextBox31.Text = "" Or TextBox32.Text = "" Then
                Exit Sub
            End If

            Dim xMM As Integer
            Dim yMM As Integer
            ' CDbl throws on non-numeric text; the inner catch discards the exception, so xMM and
            ' yMM keep their default of 0.
            Try
                xMM = Measure_ConvertToMM(CDbl(TextBox31.Text))
                yMM = Measure_ConvertToMM(CDbl(TextBox32.Text))
            Catch ex As Exception
            End Try

            Panel28.Visible = False

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Redraws the shape picture with picture references switched off. The reference flag and
    ''' DefectCheck are saved first and restored afterwards, and because the redraw has its own try
    ''' block, the restore and the cursor reset still run if it throws.
    ''' </summary>
    Sub RefreshDraw_TankCustomisation()
        Me.Cursor = Cursors.WaitCursor

        Dim SRP As Boolean = CommonAtt.Show_Picture_references
        CommonAtt.Show_Picture_references = False
        Dim DefectCheck As Boolean = CommonAtt.DefectCheck

        Try
            ReDrawShapePicture()
        Catch ex As Exception
        End Try

        CommonAtt.Show_Picture_references = SRP
        CommonAtt.DefectCheck = DefectCheck


        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Button61_Click(sender As Object, e As EventArgs) Handles Button61.Click
        RefreshDraw_TankCustomisation()
    End Sub
    ''' <summary>
    ''' Runs on MouseUp instead of Scroll, so the Y annular offset is applied and the tank redrawn
    ''' once, when the thumb is released.
    ''' </summary>
    Private Sub TrackBar13_MouseUp(sender As Object, e As MouseEventArgs) Handles TrackBar13.MouseUp
        Try
            ModifyYAnnularOffset()
            DrawTank()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same as the Y offset handler, applied to the X annular offset.
    ''' </summary>
    Private Sub TrackBar14_MouseUp(sender As Object, e As MouseEventArgs) Handles TrackBar14.MouseUp
        Try
            ModifyXAnnularOffset()
            DrawTank()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub CheckBox15_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox15.CheckedChanged
        Try
            ' Mirrors the checkbox into ShowCentreAxis. Nothing is redrawn here, so the change
            ' appears on the next draw.
            If CheckBox15.Checked = True Then
                ShowCentreAxis = True
            Else
                ShowCentreAxis = False
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Form1_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged

    End Sub

    ''' <summary>
    ''' Shows the thickness dialog modally, owned by FormParent; the caller waits until it closes.
    ''' </summary>
    Sub SetThickness()
        Dim ThicknessDialog As New Thickness_set
        ThicknessDialog.ShowDialog(FormParent)
    End Sub
    ''' <summary>
    ''' Shared by the main menu item and the tool-strip item, so both open the same dialog.
    ''' </summary>
    Private Sub MenuItem54_Click(sender As Object, e As EventArgs) Handles MenuItem54.Click, NominalPlateThicknessToolStripMenuItem.Click




        SetThickness()
    End Sub
    Private Sub Label41_Click(sender As Object, e As EventArgs) Handles Label41.Click

    End Sub
    Private Sub Button63_Click(sender As Object, e As EventArgs) Handles Button63.Click
        Try
            add_pic_start_stop()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Toggles picture-adding mode and the button caption together. Callers that set addPicture to
    ''' True first and then call this always end up with the mode off: True is flipped to False and
    ''' the caption returns to "Set Picture Reference".
    ''' </summary>
    Sub add_pic_start_stop()

        If addPicture = False Then
            addPicture = True
            Button63.Text = "Cancel"
        Else
            addPicture = False
            Button63.Text = "Set Picture Reference"
        End If

    End Sub
    ''' <summary>
    ''' Works only while references are shown. The hit test uses the mouse position stored for the
    ''' edit view. In annular mode it passes row and plate 0, the current annular index and the
    ''' annular flag. In plate mode it passes the EditPlate row, plate, reference, dimensions and
    ''' scale, which are zero-based, hence the +1 in the window title.
    ''' </summary>
    Private Sub PictureBox10_DoubleClick(sender As Object, e As EventArgs) Handles PictureBox10.DoubleClick
        'called when you double click on a picture reference in edit camera 1 and 3. 
        Dim r As Rectangle
        Try
            If CommonAtt.Show_Picture_references = True Then
                Dim dp As New DrawPlate
                Dim i As Integer
                Dim g As Graphics = PictureBox10.CreateGraphics()
                Dim RR As New Real_Representation
                Dim filename As String = ""
                If CommonAtt.DrawAnnularPlate = True Then
                    ' r is never assigned and keeps its default Rectangle value; the annular hit
                    ' test is given no plate dimensions.
                    i = dp.CheckPicturePolygon(g, CommonAtt.EditMouse.X, CommonAtt.EditMouse.Y, 0, 0, CommonAtt.AnnularIndex, True, CStr(0), r, AnnularStruct.AnnPlate.PlateViewScale)
                    If i >= 0 Then
                        Try
                            ' A failed lookup in Real_Pictures is caught here, and filename keeps
                            ' whatever it held before.
                            filename = Real_Pictures.Ring(CommonAtt.annular_ring_number).Annular(CommonAtt.AnnularIndex).Real_Representation(i).picture_filename
                            RR.Text = "Annular " & CommonAtt.AnnularIndex + 1 & "  | " & filename
                            RR.TextBox1.Text = Real_Pictures.Ring(CommonAtt.annular_ring_number).Annular(CommonAtt.AnnularIndex).Real_Representation(i).comment
                        Catch ex As Exception

                        End Try
                    End If
                Else
                    i = dp.CheckPicturePolygon(g, CommonAtt.EditMouse.X, CommonAtt.EditMouse.Y, SinglePlateStruct.EditPlate.Row, SinglePlateStruct.EditPlate.Plate, 0, False, SinglePlateStruct.EditPlate.PlateRef, SinglePlateStruct.EditPlate.PlateDimens, SinglePlateStruct.EditPlate.Scale)
                    If i >= 0 Then
                        Try
                            filename = Real_Pictures.Row(SinglePlateStruct.EditPlate.Row).Plate(SinglePlateStruct.EditPlate.Plate).Real_Representation(i).picture_filename
                            RR.Text = "Row " & SinglePlateStruct.EditPlate.Row + 1 & ", Plate " & SinglePlateStruct.EditPlate.Plate + 1 & "  | " & filename
                            RR.TextBox1.Text = Real_Pictures.Row(SinglePlateStruct.EditPlate.Row).Plate(SinglePlateStruct.EditPlate.Plate).Real_Representation(i).comment
                        Catch ex As Exception
                        End Try
                    End If
                End If
                g.Dispose()

                ' A negative index means the double-click hit no reference, and nothing is opened.
                If i >= 0 Then
                    Dim ext As String = Path.GetExtension(filename).ToLower
                    ' Reference files are looked up in the Temp_DIR folder under the user profile,
                    ' not in a project folder.
                    Dim tempfolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), Common.CommonAtt.Temp_DIR) 'temporary directory in users directory
                    Dim source As String = Path.Combine(tempfolder, filename) 'find the file within tmp directroy
                    ' The extension is lower-cased first, so ".PDF" also takes the document
                    ' branch.
                    If ext = ".pdf" Then
                        'documents type
                        Try
                            ' Process.Start with a document path opens it in whatever application
                            ' the shell associates with the file type.
                            System.Diagnostics.Process.Start(source)
                        Catch ex As Exception
                            MsgBox("Cannot Start Adobe Acrobat, please install to view documentation", MsgBoxStyle.Exclamation, "Documentation Error")
                        End Try

                    Else
                        'picture type
                        Try
                            ' Image.FromFile keeps the file locked until the image is disposed.
                            ' Copying it into a new Bitmap and disposing the original releases the
                            ' file while the window keeps the copy.
                            Dim img As System.Drawing.Image = System.Drawing.Image.FromFile(source)
                            Dim b As New System.Drawing.Bitmap(img)
                            img.Dispose()
                            Dim width As Integer = b.Width
                            Dim height As Integer = b.Height
                            ' Widens the window in proportion to the picture: a 1600×1200 image
                            ' gives 1.333, so a 300-pixel-wide window becomes 400 pixels wide
                            ' while its height stays the same.
                            Dim aspectRatio As Double = width / height
                            RR.Width = RR.Width * aspectRatio
                            RR.PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
                            RR.PictureBox1.Image = b
                            RR.Owner = Me
                            RR.Icon = Me.Icon
                            RR.TextBox1.Enabled = True
                            ' From the edit view the window is shown modelessly, with its button
                            ' visible and current_index recording which reference i was opened.
                            RR.Button1.Visible = True
                            RR.TextBox1.Select(0, 0)
                            RR.current_index = i
                            RR.Show()
                            b = Nothing
                        Catch ex As Exception
                            MsgBox(ex.ToString)
                        End Try
                    End If
                End If

            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try


    End Sub

    ''' <summary>
    ''' Adds a picture reference to the current plate. Ticking CheckBox16 and CheckBox17 raises
    ''' their handlers, which sync all three checkboxes and redraw.
    ''' </summary>
    Private Sub MenuItem56_Click(sender As Object, e As EventArgs) Handles MenuItem56.Click
        Try
            addPicture = True
            Button63.Text = "Cancel"
            CommonAtt.Show_Picture_references = True
            CheckBox16.Checked = True
            CheckBox17.Checked = True


            Dim RR As New Real_Representation_tool
            Dim X As Double
            Dim Y As Double
            Try
                ' EditDefectMouseTrack fills the shared XEditCoor and YEditCoor. If it throws, X
                ' and Y stay 0 and the reference is added at the plate origin.
                Dim ED As New EditData
                ED.EditDefectMouseTrack()
                X = EditData.XEditCoor
                Y = EditData.YEditCoor
            Catch ex As Exception
            End Try
            ' Row 0, plate 0 and the False flag select the plate form of Add; the annular
            ' arguments are 0.
            RR.Add(SinglePlateStruct.EditPlate.Row, SinglePlateStruct.EditPlate.Plate, X, Y, 0, 0, False)
            addPicture = True
            add_pic_start_stop()
            Dim DP As New DrawPlate
            DP.DrawEditPlate(SinglePlateStruct.EditPlate.Row, SinglePlateStruct.EditPlate.Plate, PictureBox10, CommonAtt.EditPlateScale, False)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The hit test runs before the confirmation box, so the deleted index is the reference under
    ''' the mouse when the menu was invoked.
    ''' </summary>
    Private Sub MenuItem57_Click(sender As Object, e As EventArgs) Handles MenuItem57.Click
        'delete shape picture reference in edit plate view
        Try

            Dim RR As New Real_Representation_tool
            Dim dp As New DrawPlate
            Dim g As Graphics = PictureBox10.CreateGraphics()
            Dim index As Integer = dp.CheckPicturePolygon(g, CommonAtt.EditMouse.X, CommonAtt.EditMouse.Y, SinglePlateStruct.EditPlate.Row, SinglePlateStruct.EditPlate.Plate, 0, False, SinglePlateStruct.EditPlate.PlateRef, SinglePlateStruct.EditPlate.PlateDimens, SinglePlateStruct.EditPlate.Scale)
            g.Dispose()
            ' MessageBoxDefaultButton.Button2 makes No the default, so pressing Enter does not
            ' delete. Both branches turn picture-adding mode off; only Yes deletes and redraws.
            If (MessageBox.Show("Delete picture representation?", "Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.No) Then
                addPicture = True
                add_pic_start_stop()
            Else
                RR.delete(SinglePlateStruct.EditPlate.Row, SinglePlateStruct.EditPlate.Plate, index, 0, 0, False)
                addPicture = True
                add_pic_start_stop()
                dp.DrawEditPlate(EditRow, EditPlate, PictureBox10, CommonAtt.EditPlateScale, False)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same lookup as the edit-view double-click, but for the tank diagram view: it uses Pic3Mouse
    ''' and PlateCoor, whose Row and Plate are one-based. For example PlateCoor.Row 3 reads array
    ''' index 2 and is shown as "Row 3" in the title.
    ''' </summary>
    Private Sub PictureBox3_DoubleClick(sender As Object, e As EventArgs) Handles PictureBox3.DoubleClick
        'called when you double click on a picture reference in camera 2. 
        Dim r As Rectangle
        Try
            If CommonAtt.Show_Picture_references = True Then
                Dim dp As New DrawPlate
                Dim i As Integer
                Dim g As Graphics = PictureBox3.CreateGraphics()
                Dim RR As New Real_Representation
                Dim filename As String = ""
                If CommonAtt.DrawAnnularPlate = True Then
                    i = dp.CheckPicturePolygon(g, CommonAtt.Pic3Mouse.X, CommonAtt.Pic3Mouse.Y, 0, 0, CommonAtt.AnnularIndex, True, CStr(0), r, AnnularStruct.AnnPlate.PlateViewScale)
                    If i >= 0 Then
                        Try
                            filename = Real_Pictures.Ring(CommonAtt.annular_ring_number).Annular(CommonAtt.AnnularIndex).Real_Representation(i).picture_filename
                            RR.Text = "Annular " & CommonAtt.AnnularIndex + 1 & "  | " & filename
                            RR.TextBox1.Text = Real_Pictures.Ring(CommonAtt.annular_ring_number).Annular(CommonAtt.AnnularIndex).Real_Representation(i).comment
                        Catch ex As Exception

                        End Try

                    End If
                Else
                    i = dp.CheckPicturePolygon(g, CommonAtt.Pic3Mouse.X, CommonAtt.Pic3Mouse.Y, SinglePlateStruct.PlateCoor.Row - 1, SinglePlateStruct.PlateCoor.Plate - 1, 0, False, SinglePlateStruct.PlateCoor.PlateRef, SinglePlateStruct.PlateCoor.PlateDimens, SinglePlateStruct.PlateCoor.Scale)
                    If i >= 0 Then
                        Try
                            filename = Real_Pictures.Row(SinglePlateStruct.PlateCoor.Row - 1).Plate(SinglePlateStruct.PlateCoor.Plate - 1).Real_Representation(i).picture_filename
                            RR.Text = "Row " & SinglePlateStruct.PlateCoor.Row & ", Plate " & SinglePlateStruct.PlateCoor.Plate & "  | " & filename
                            RR.TextBox1.Text = Real_Pictures.Row(SinglePlateStruct.PlateCoor.Row - 1).Plate(SinglePlateStruct.PlateCoor.Plate - 1).Real_Representation(i).comment
                        Catch ex As Exception
                            MessageBox.Show(ex.ToString)
                        End Try
                    End If
                End If
                g.Dispose()

                If i >= 0 Then
                    Dim ext As String = Path.GetExtension(filename).ToLower
                    Dim tempfolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), Common.CommonAtt.Temp_DIR) 'temporary directory in users directory
                    Dim source As String = Path.Combine(tempfolder, filename) 'find the file within tmp directroy
                    If ext = ".pdf" Then
                        'documents type
                        Try
                            System.Diagnostics.Process.Start(source)
                        Catch ex As Exception
                            MsgBox("Cannot Start Adobe Acrobat, please install to view documentation", MsgBoxStyle.Exclamation, "Documentation Error")
                        End Try

                    Else
                        'picture type
                        Try

                            ' Assigning an empty rectangle to Cursor.Clip lifts any confinement of
                            ' the mouse before the modal window opens.
                            Cursor.Clip = New Rectangle
                            Dim img As System.Drawing.Image = System.Drawing.Image.FromFile(source)
                            Dim b As New System.Drawing.Bitmap(img)
                            img.Dispose()
                            Dim width As Integer = b.Width
                            Dim height As Integer = b.Height
                            Dim aspectRatio As Double = width / height
                            RR.Width = RR.Width * aspectRatio
                            RR.PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
                            RR.PictureBox1.Image = b
                            RR.Owner = Me
                            RR.Icon = Me.Icon
                            RR.TextBox1.Enabled = True
                            ' Here the button is hidden and the window is modal.
                            RR.Button1.Visible = False
                            RR.TextBox1.Select(0, 0)
                            ' A form shown with ShowDialog is not disposed when it closes, so it
                            ' is disposed explicitly once the dialog returns.
                            RR.ShowDialog()
                            RR.Dispose()
                            b = Nothing
                        Catch ex As Exception
                            MessageBox.Show(ex.ToString)
                        End Try
                    End If
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try


    End Sub

    ''' <summary>
    ''' Adds a picture reference to the current annular.
    ''' </summary>
    Private Sub MenuItem59_Click(sender As Object, e As EventArgs) Handles MenuItem59.Click
        'add start picture point on the annulars
        Try
            addPicture = True
            Button63.Text = "Cancel"
            CommonAtt.Show_Picture_references = True
            CheckBox16.Checked = True
            CheckBox17.Checked = True


            Dim RR As New Real_Representation_tool
            Dim X As Double
            Dim Y As Double
            Try
                If CommonAtt.DrawAnnularPlate = True Then
                    Dim b As New AnnularStruct
                    ' Converts the mouse position to plate units relative to AnnDefectOrigin,
                    ' flipping Y because screen Y grows downward. With mouse (250,100), origin
                    ' (50,300) and scale 2, this gives X = 100 and Y = 100, rounded to two
                    ' decimals. Outside annular mode X and Y stay 0.
                    X = Math.Round((CommonAtt.EditMouse.X - CommonAtt.AnnDefectOrigin.X) / b.AnnPlate.PlateViewScale, 2)
                    Y = Math.Round((CommonAtt.AnnDefectOrigin.Y - CommonAtt.EditMouse.Y) / b.AnnPlate.PlateViewScale, 2)
                End If
            Catch ex As Exception
            End Try

            ' Row and plate are 0, and the ring number, annular index and True flag select the
            ' annular form of Add.
            RR.Add(0, 0, X, Y, CommonAtt.annular_ring_number, CommonAtt.AnnularIndex, True)
            addPicture = True
            add_pic_start_stop()
            Dim g As Graphics = PictureBox10.CreateGraphics()
            DrawAnnular(g, PictureBox10, True)
            g.Dispose()


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Deletes the annular reference under the edit-view mouse after confirmation; No only leaves
    ''' picture-adding mode. The same Graphics object is used for the redraw and is disposed after
    ''' either branch.
    ''' </summary>
    Private Sub MenuItem60_Click(sender As Object, e As EventArgs) Handles MenuItem60.Click
        'deletes annular shape picture reference in edit plate view
        Dim r As Rectangle
        Try

            Dim RR As New Real_Representation_tool
            Dim dp As New DrawPlate
            Dim g As Graphics = PictureBox10.CreateGraphics()
            Dim a As New AnnularStruct
            Dim index As Integer = dp.CheckPicturePolygon(g, CommonAtt.EditMouse.X, CommonAtt.EditMouse.Y, 0, 0, CommonAtt.AnnularIndex, True, CStr(0), r, AnnularStruct.AnnPlate.PlateViewScale)
            If (MessageBox.Show("Delete picture representation?", "Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.No) Then
                addPicture = True
                add_pic_start_stop()
            Else
                RR.delete(0, 0, index, CommonAtt.annular_ring_number, CommonAtt.AnnularIndex, True)
                addPicture = True
                add_pic_start_stop()
                DrawAnnular(g, PictureBox10, True)
            End If
            g.Dispose()

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Picks the annular from ComboBox9's selection (-1 when nothing is selected) and draws it
    ''' through DrawAnnulars at AnnularScale. AnnularScale and the view X/Y are saved before the
    ''' call and written back after it, so changes the drawing routine makes to them do not persist.
    ''' </summary>
    Sub DrawAnnular(ByVal g As Graphics, ByVal pb As PictureBox, ByVal isEditDrawing As Boolean)
        Try


            Dim DA As New DrawAnnulars
            Dim AS1 As Single = CommonAtt.AnnularScale
            CommonAtt.AnnularIndex = ComboBox9.SelectedIndex


            Dim ViewX As Double = CommonAtt.AnnularViewX
            Dim ViewY As Double = CommonAtt.AnnularViewY
            ' The picture box receives a clone, so it holds its own copy rather than the bitmap
            ' DrawAnnular returned.
            pb.Image = DA.DrawAnnular(pb, CommonAtt.AnnularScale, CommonAtt.AnnularIndex, isEditDrawing, False).Clone
            If isEditDrawing = True Then
                ' For edit drawings a second, independent clone is kept in EDITPLATEBMP.
                CommonAtt.EDITPLATEBMP = pb.Image.Clone
            End If
            CommonAtt.AnnularScale = AS1

            CommonAtt.AnnularViewX = ViewX
            CommonAtt.AnnularViewY = ViewY
        Catch ex As Exception
        End Try
    End Sub
    Private Sub PictureBox3_DockChanged(sender As Object, e As EventArgs) Handles PictureBox3.DockChanged

    End Sub

    ''' <summary>
    ''' Keeps all three reference checkboxes in step. Setting Checked to its current value raises no
    ''' event, so the cascade ends after one round: ticking 16 ticks 17 and 18, whose handlers each
    ''' run once and redraw their views, and writing 16 again changes nothing.
    ''' </summary>
    Private Sub CheckBox16_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox16.CheckedChanged
        'enable  view shape picture references in edit plate view
        Try
            CommonAtt.Show_Picture_references = CheckBox16.Checked
            CheckBox16.Checked = CommonAtt.Show_Picture_references
            CheckBox17.Checked = CommonAtt.Show_Picture_references
            CheckBox18.Checked = CommonAtt.Show_Picture_references
            ' Redraws the edit view, annular or plate, so references appear or disappear at once.
            If CommonAtt.DrawAnnularPlate = True Then
                Dim g As Graphics = PictureBox10.CreateGraphics()
                DrawAnnular(g, PictureBox10, True)
                g.Dispose()
            Else
                Dim dp As New DrawPlate
                dp.DrawEditPlate(SinglePlateStruct.EditPlate.Row, SinglePlateStruct.EditPlate.Plate, PictureBox10, CommonAtt.EditPlateScale, False)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CheckBox17_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox17.CheckedChanged
        'show shape picture references in camera 2, Tank Diagram view
        Try
            CommonAtt.Show_Picture_references = CheckBox17.Checked
            CheckBox16.Checked = CommonAtt.Show_Picture_references
            CheckBox17.Checked = CommonAtt.Show_Picture_references
            CheckBox18.Checked = CommonAtt.Show_Picture_references

            ' Redraws the tank diagram view in PictureBox3, either the annular or the plate
            ' layout.
            If CommonAtt.DrawAnnularPlate = True Then
                Dim g As Graphics = PictureBox3.CreateGraphics()
                DrawAnnular(g, PictureBox3, False)
                g.Dispose()
            Else
                Dim dp As New DrawPlate
                dp.DrawPlate(PictureBox3, True)
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub MenuItem58_Click(sender As Object, e As EventArgs) Handles MenuItem58.Click

    End Sub

    Private Sub CheckBox18_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox18.CheckedChanged
        'show shape picture referencs in camera 3
        Try
            CommonAtt.Show_Picture_references = CheckBox18.Checked
            CheckBox16.Checked = CommonAtt.Show_Picture_references
            CheckBox17.Checked = CommonAtt.Show_Picture_references
            CheckBox18.Checked = CommonAtt.Show_Picture_references
            ' For this view the whole tank is redrawn.
            DrawTank()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ComboBox10_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox10.SelectedIndexChanged
        Try
            ' Stores the selected index as the annular type (-1 when the selection is cleared) and
            ' redraws the tank with it.
            CommonAtt.Annular_type = ComboBox10.SelectedIndex
            DrawTank()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the offset trackbars, this one updates the radius on every Scroll event, not just on
    ''' release.
    ''' </summary>
    Private Sub TrackBar21_Scroll(sender As Object, e As EventArgs) Handles TrackBar21.Scroll
        Try
            Update_PatChRadius()
        Catch ex As Exception
        End Try
    End Sub
End Class
