' Adds, clears and imports discontinuities for the plate or annular plate shown in the edit view,
' and also holds a few vacuum-view and zoom handlers. Button54 arms single-discontinuity mode, and
' Button56 then adds one from typed X/Y values. The overloads that take screen coordinates convert
' a PictureBox10 pixel to millimetres instead. Every add routine builds a rectangle centred on the
' point in CommonAtt.PolygonPoints(1..4), sized from the width/height fields, then triggers
' MenuItem29 and leaves the armed mode. Button55 substitutes one row/plate's data from a file
' chosen by machine type. State is shared through CommonAtt, EditRow, EditPlate and AnnularIndex.
Option Strict Off
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Math
Imports MilaBex
Imports Newtonsoft.Json.Linq
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Size (mm) of a single discontinuity added on an annular (TextBox34 and TextBox35), and the
    ''' last size that was valid.
    ''' </summary>
    Private Width_of_Single_Discontinuity_For_Annular As Double = 50
    Private Height_of_Single_Discontinuity_For_Annular As Double = 50
    ''' <summary>
    ''' The Prev_ values hold the last size that was read successfully. Each add routine copies the
    ''' current size into them after reading it, and copies them back if the read throws.
    ''' </summary>
    Private Prev_Width_of_Single_Discontinuity_For_Annular As Double = 50
    Private Prev_Height_of_Single_Discontinuity_For_Annular As Double = 50
    ''' <summary>
    ''' The first VacMenu entry is visible only when FULL_VERSION is True. This is re-evaluated on
    ''' each popup, so a change to FULL_VERSION shows on the next opening.
    ''' </summary>
    Private Sub VacMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles VacMenu.Popup
        If FULL_VERSION = True Then
            VacMenu.MenuItems(0).Visible = True
        Else
            VacMenu.MenuItems(0).Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Deletes every discontinuity on the annular at AnnularIndex when CommonAtt.DrawAnnularPlate
    ''' is set, otherwise on the plate at EditRow/EditPlate. A Yes/No prompt defaulting to No comes
    ''' first. Any exception is swallowed, so a failure shows no message.
    ''' </summary>
    Private Sub Button53_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button53.Click
        Try
            If CommonAtt.DrawAnnularPlate Then
                If MessageBox.Show("Do you wish to delete all discontinuity's on this annular plate?", "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    Array.Clear(TankData.Tank.Annular.r(AnnularIndex).Poly, 0, TankData.Tank.Annular.r(AnnularIndex).Poly.Length - 1)
                    ' ReDim without Preserve replaces Poly with a fresh one-element array (index 0
                    ' only), dropping all earlier entries. The redraw and the maximum
                    ' recalculation run only after that.
                    ReDim TankData.Tank.Annular.r(AnnularIndex).Poly(0)
                    Call RedrawAnnularPlate()
                    Call ConditionAnnularMaximum()
                End If
            Else
                If MessageBox.Show("Do you wish to delete all discontinuity's on this plate?", "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    Array.Clear(TankData.Tank.Row(EditRow).Plates(EditPlate).DefectPoly(0).Poly, 0, TankData.Tank.Row(EditRow).Plates(EditPlate).DefectPoly(0).Poly.Length - 1)
                    ' This resizes the DefectPoly array itself to a single default element,
                    ' discarding every defect polygon group on the plate, not only the points of
                    ' the first.
                    ReDim TankData.Tank.Row(EditRow).Plates(EditPlate).DefectPoly(0)

                    Call RedrawEditPlate()
                    ' Update forces PictureBox10 to paint now, before ConditionPlateMaximum runs.
                    PictureBox10.Update()
                    Call ConditionPlateMaximum()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Toggles single-discontinuity mode. A second click while CommonAtt.SingleDefect is True acts
    ''' as Cancel and restores the same UI that Button57 restores.
    ''' </summary>
    Private Sub Button54_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button54.Click
        If CommonAtt.SingleDefect = True Then
            GroupBox9.Enabled = True
            Label188.Visible = False
            Panel25.Visible = False
            Button54.Text = "Add Single discontinuity"
            CommonAtt.SingleDefect = False
            MenuItem72.Text = "Add Single discontinuity"
            Exit Sub
        End If


        ' While armed, GroupBox9 is locked and Panel25 and Label188 are shown. An add routine or a
        ' cancel path hides them again.
        GroupBox9.Enabled = False
        Label188.Visible = True
        Panel25.Visible = True

        CommonAtt.SingleDefect = True
        Button54.Text = "Cancel"
        MenuItem72.Text = "Cancel Single discontinuity"

        ' EditDefectMouseTrack is started only after CommonAtt.SingleDefect has been set to True.
        Dim courser As New EditData()
        courser.EditDefectMouseTrack()

    End Sub

    ''' <summary>
    ''' Replaces one row/plate with the contents of a single plate file. The row and plate come from
    ''' ComboBox7 and ComboBox6 as 1-based text, so "3" and "5" give row 2 and plate 4. On success
    ''' the combos, EditRow and EditPlate are set to them.
    ''' </summary>
    Private Sub Button55_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button55.Click
        ' Only VS2 and FM3D set a filter. For any other machine type the dialog keeps whatever
        ' filter it last had.
        Select Case CommonAtt.MachineUsed
            Case MachineType.VS2
                OpenFileDialog1.Filter = "VS2i Plate Files *.fm2|*.fm2"
            Case MachineType.FM3D
                OpenFileDialog1.Filter = "3D Plate Files *.fm3rectangular|*.fm3rectangular"
        End Select


        Select Case CommonAtt.MachineUsed
            Case MachineType.VS2

            Case MachineType.FM3D

        End Select

        OpenFileDialog1.ShowReadOnly = False
        OpenFileDialog1.CheckFileExists = True
        Dim openprogress As Progress = New Progress
        ' The cleanup after this If runs whether the dialog is confirmed or cancelled, so
        ' enableForm, the Panel55 refresh and Button59's click happen either way.
        If OpenFileDialog1.ShowDialog(Forms.FormParent) = DialogResult.OK Then
            Try
                Dim filepath As String = OpenFileDialog1.FileName


                Dim importRowfile As String = OpenFileDialog1.FileName
                Dim row As Integer
                Dim plate As Integer
                Try
                    ' Convert.ToInt32 throws on empty or non-numeric text. This exit also skips
                    ' the cleanup and Button59 below, but nothing needs undoing yet: disableForm
                    ' has not run and the progress window is not shown.
                    row = System.Convert.ToInt32(ComboBox7.Text) - 1
                Catch ex As Exception
                    MsgBox("Row Index invalid", MsgBoxStyle.Exclamation, "Tankview Inspection Mapping System")
                    Exit Sub
                End Try
                plate = EditPlate
                Try
                    plate = System.Convert.ToInt32(ComboBox6.Text) - 1
                Catch ex As Exception
                    MsgBox("Plate index invalid", MsgBoxStyle.Exclamation, "Tankview Inspection Mapping System")
                    Exit Sub
                End Try
                Me.Cursor = Cursors.WaitCursor

                openprogress.Owner = Me

                Call disableForm()
                UpperLabel = "Substituting Row " & row + 1 & ", Plate " & plate + 1 & " for data from " & System.IO.Path.GetFileName(importRowfile)
                LowerLabel = "Please Wait"
                ' DoEvents lets the disabled form repaint before the progress window appears. The
                ' second call lets its labels paint before the blocking import starts.
                Application.DoEvents()

                openprogress.Label1.TextAlign = ContentAlignment.MiddleCenter
                openprogress.Label1.Text = UpperLabel
                openprogress.Label2.Text = LowerLabel
                openprogress.Show()
                Application.DoEvents()

                openprogress.ProgressBar1.Value = 10
                Dim get_row_file As GetNewData = New GetNewData

                ' Any exception from here on is reported by the outer Catch. Control then goes
                ' straight to the cleanup, and EditRow and EditPlate stay unchanged.
                get_row_file.ImportSingleFile(importRowfile, row, plate)
                openprogress.ProgressBar1.Value = 50
                Dim get_plate As DrawPlate = New DrawPlate
                openprogress.ProgressBar1.Value = 100

                Dim edit_effect As EditData = New EditData

                Call edit_effect.FillRowComboEditData()

                ComboBox7.Text = row + 1
                ComboBox6.Text = plate + 1
                EditRow = row
                EditPlate = plate


            Catch ex As Exception
                MsgBox("Plate substitution failed: " & ex.Message, MsgBoxStyle.Exclamation, "Tankview Inspection Mapping System")
            End Try
        End If
        ' Close is reached even when the progress window was never shown. Any error here is
        ' ignored so the rest of the cleanup still runs.
        Try
            openprogress.Label1.TextAlign = ContentAlignment.BottomLeft
            openprogress.Close()

        Catch ex As Exception
        End Try
        Call enableForm(False)
        ' When RowPlateText is False, ComboBox15 shows the single number that
        ' RowPlateNumberingClass maps the 1-based EditRow+1/EditPlate+1 pair to. After a failed
        ' import that is still the previous plate.
        If RowPlateText = True Then
            Panel55.Visible = False
        Else
            Panel55.Visible = True
            ComboBox15.Text = RowPlateNumberingClass.RowPlateToNumber(EditRow + 1, EditPlate + 1)
        End If
        Me.Cursor = Cursors.Default

        ' Button59's handler is triggered last, after the form is re-enabled and the cursor reset.
        Button59.PerformClick()

    End Sub

    ''' <summary>
    ''' Adds one rectangular discontinuity to the current annular from the X/Y typed in
    ''' TextBox31/TextBox32, converted from display units to millimetres by Measure_ConvertToMM. The
    ''' outer Try swallows anything not handled inside, leaving the mode as it was.
    ''' </summary>
    Public Sub AddSingleAnnularDefect()
        Try
            Dim tempAnnStruct = New AnnularStruct()
            Panel25.Visible = True
            Dim X As Double, Y As Double
            Try
                X = Measure_ConvertToMM(CDbl(TextBox31.Text))
            Catch ex As Exception
                MsgBox("X is not a numeric value", MsgBoxStyle.Exclamation, "Tankview Inspection Mapping System")
                Exit Sub
            End Try
            'flip x value when the track starts at corner 3
            If AnnularIndex < Annular_tracks.Annular.Length Then
                ' The AnnularIndex bound check skips the flip when no track exists for this
                ' annular, so X keeps its typed sign.
                If Annular_tracks.Annular(AnnularIndex).StartCorner = 3 Then X *= -1
            End If

            Try
                Y = Measure_ConvertToMM(CDbl(TextBox32.Text))
            Catch ex As Exception
                MsgBox("Y is not a numeric value", MsgBoxStyle.Exclamation, "Tankview Inspection Mapping System")
                Exit Sub
            End Try

            ' Maps millimetres to PictureBox10 pixels by scaling and then shifting by
            ' AnnDefectOrigin, with Y negated because screen Y grows downward. E.g. scale 0.5,
            ' origin (200, 300), X 100 and Y 40 give pointx 250 and pointy -(20 - 300) = 280. CInt
            ' rounds halves to even.
            Dim pointx As Integer = CInt(X * AnnularStruct.AnnPlate.PlateViewScale + AnnDefectOrigin.X)
            Dim pointy As Integer = -1 * CInt(Y * AnnularStruct.AnnPlate.PlateViewScale - AnnDefectOrigin.Y)

            'Create annular plate

            Dim dr As New DrawAnnulars()
            Dim GP As New GraphicsPath()
            GP = dr.DrawAnnularPath(GP, PictureBox10, True)


            ' IsVisible tests the pixel against the annular outline path returned by
            ' DrawAnnularPath. A point outside is still added if the user answers Yes.
            If GP.IsVisible(pointx, pointy) = False Then
                If MsgBox("Discontinuity outside annular, Do you wish to add defect?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
            End If

            ' PolygonPoints and polyPoints are sized to indices 0..4 with Preserve. Only 1..4 are
            ' written below, as the four corners.
            ReDim Preserve CommonAtt.PolygonPoints(4), CommonAtt.polyPoints(4)

            Dim tempclick As Double = X
            Dim tempclick2 As Double = Y
            Dim tempdiscontrow As Double = AnnularStruct.AnnPlate.Row
            Dim tempdiscplate As Double = AnnularStruct.AnnPlate.Plate
            Dim tempPolyWidth As Double
            Dim tempPolyHeight As Double

            ' On failure the previous size is restored and nothing is added. On success the size
            ' read becomes the new previous size.
            Try
                tempPolyWidth = Width_of_Single_Discontinuity_For_Annular
                tempPolyHeight = Height_of_Single_Discontinuity_For_Annular

            Catch ex As Exception
                Width_of_Single_Discontinuity_For_Annular = Prev_Width_of_Single_Discontinuity_For_Annular
                Height_of_Single_Discontinuity_For_Annular = Prev_Height_of_Single_Discontinuity_For_Annular
                Button54.Text = "Add Single discontinuity"
                MessageBox.Show("Invalid width or height for single discontinuity", "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End Try

            Prev_Width_of_Single_Discontinuity_For_Annular = Width_of_Single_Discontinuity_For_Annular
            Prev_Height_of_Single_Discontinuity_For_Annular = Height_of_Single_Discontinuity_For_Annular

            If AnnularIndex < Annular_tracks.Annular.Length Then
                If Annular_tracks.Annular(AnnularIndex).StartCorner = 3 Then
                    ' tempclick already holds the flipped X, so negating it again shows the X the
                    ' user typed. The corners below use the flipped value.
                    StatusBar1.Panels(1).Text = "From plate reference, X: " & -1 * Measure_Display(tempclick) & ", Y: " & Measure_Display(tempclick2)
                Else
                    StatusBar1.Panels(1).Text = "From plate reference, X: " & Measure_Display(tempclick) & ", Y: " & Measure_Display(tempclick2)
                End If
            End If

            ' Corners 1 to 4 run anticlockwise from (x - w/2, y - h/2), in millimetres with Y up.
            ' E.g. centre (100, 40) and the default 50 x 50 give (75, 15), (125, 15), (125, 65),
            ' (75, 65).
            CommonAtt.PolygonPoints(1).X = tempclick - (tempPolyWidth / 2)
            CommonAtt.PolygonPoints(1).Y = tempclick2 - (tempPolyHeight / 2)
            CommonAtt.PolygonPoints(2).X = tempclick + (tempPolyWidth / 2)
            CommonAtt.PolygonPoints(2).Y = tempclick2 - (tempPolyHeight / 2)
            CommonAtt.PolygonPoints(3).X = tempclick + (tempPolyWidth / 2)
            CommonAtt.PolygonPoints(3).Y = tempclick2 + (tempPolyHeight / 2)
            CommonAtt.PolygonPoints(4).X = tempclick - (tempPolyWidth / 2)
            CommonAtt.PolygonPoints(4).Y = tempclick2 + (tempPolyHeight / 2)

            Dim soundnotify2 As New Sound
            Try
                ' A missing or unplayable sound file is ignored so the add still completes.
                soundnotify2.PlaySoundFile(Application.StartupPath & "\sounds\NIMClick.wav")
            Catch ex As Exception
            End Try

            Button54.Text = "Add Single discontinuity"
            ' MenuItem29's handler is triggered only after all four corners are set. Nothing in
            ' this routine writes them into the tank data itself.
            MenuItem29.PerformClick()

            ' Leaves single-discontinuity mode. GroupBox9 and MenuItem72 are reset only on the
            ' cancel paths (Button54's second click and Button57).
            Panel25.Visible = False
            Button54.Text = "Add Single discontinuity"
            SingleDefect = False
            Label188.Visible = False
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Screen-coordinate form: X_in/Y_in are PictureBox10 pixels, tested against the annular
    ''' outline directly and then converted back to millimetres. There is no outer Try, so
    ''' exceptions reach the caller. Unlike the typed form, no start-corner flip is applied.
    ''' </summary>
    Public Sub AddSingleAnnularDefect(ByVal X_in As Integer, ByVal Y_in As Integer)
        Dim tempAnnStruct = New AnnularStruct()
        Panel25.Visible = True
        Dim pointx As Integer = X_in
        Dim pointy As Integer = Y_in
        Dim dr As New DrawAnnulars()
        Dim GP As New GraphicsPath()
        GP = dr.DrawAnnularPath(GP, PictureBox10, True)

        If GP.IsVisible(pointx, pointy) = False Then
            If MsgBox("Discontinuity outside annular, Do you wish to add defect?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        End If

        ReDim Preserve CommonAtt.PolygonPoints(4), CommonAtt.polyPoints(4)

        ' This is the inverse of the typed form's mapping: pixel (250, 280) with scale 0.5 and
        ' origin (200, 300) gives (100, 40) mm, stored as Single.
        Dim flippedScaledX As Single = (X_in - AnnDefectOrigin.X) / AnnularStruct.AnnPlate.PlateViewScale
        Dim flippedScaledY As Single = (AnnDefectOrigin.Y - Y_in) / AnnularStruct.AnnPlate.PlateViewScale
        Dim tempclick As Single = flippedScaledX
        Dim tempclick2 As Single = flippedScaledY
        Dim tempdiscrow As Double = AnnularStruct.AnnPlate.Row
        Dim tempdiscplate As Double = AnnularStruct.AnnPlate.Plate
        Dim tempPolyWidth As Integer
        Dim tempPolyHeight As Integer

        Try
            ' Convert.ToInt32 rounds halves to even, so 50.5 becomes 50. It throws
            ' OverflowException for NaN or values outside Int32, and the Catch then restores the
            ' previous size. The halving below is floating-point, so a width of 49 gives ±24.5.
            tempPolyWidth = Convert.ToInt32(Width_of_Single_Discontinuity_For_Annular)
            tempPolyHeight = Convert.ToInt32(Height_of_Single_Discontinuity_For_Annular)

        Catch ex As Exception
            Width_of_Single_Discontinuity_For_Annular = Prev_Width_of_Single_Discontinuity_For_Annular
            Height_of_Single_Discontinuity_For_Annular = Prev_Height_of_Single_Discontinuity_For_Annular
            Button54.Text = "Add Single discontinuity"
            MessageBox.Show("Invalid width or height for single discontinuity", "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub

        End Try

        Prev_Width_of_Single_Discontinuity_For_Annular = Width_of_Single_Discontinuity_For_Annular
        Prev_Height_of_Single_Discontinuity_For_Annular = Height_of_Single_Discontinuity_For_Annular

        StatusBar1.Panels(1).Text = "From plate reference, X: " & Measure_Display(tempclick) & ", Y: " & Measure_Display(tempclick2)

        CommonAtt.PolygonPoints(1).X = tempclick - (tempPolyWidth / 2)
        CommonAtt.PolygonPoints(1).Y = tempclick2 - (tempPolyHeight / 2)
        CommonAtt.PolygonPoints(2).X = tempclick + (tempPolyWidth / 2)
        CommonAtt.PolygonPoints(2).Y = tempclick2 - (tempPolyHeight / 2)
        CommonAtt.PolygonPoints(3).X = tempclick + (tempPolyWidth / 2)
        CommonAtt.PolygonPoints(3).Y = tempclick2 + (tempPolyHeight / 2)
        CommonAtt.PolygonPoints(4).X = tempclick - (tempPolyWidth / 2)
        CommonAtt.PolygonPoints(4).Y = tempclick2 + (tempPolyHeight / 2)

        Dim soundnotify2 As New Sound
        Try
            soundnotify2.PlaySoundFile(Application.StartupPath & "\sounds\NIMClick.wav")
        Catch ex As Exception
        End Try

        Button54.Text = "Add Single discontinuity"
        MenuItem29.PerformClick()

        Panel25.Visible = False
        Button54.Text = "Add Single discontinuity"
        SingleDefect = False
    End Sub
    ''' <summary>
    ''' Plate counterpart of the typed add. It uses the same TextBox31/TextBox32 reading and
    ''' rectangle, but has no inside test and no start-corner flip.
    ''' </summary>
    Public Sub AddSinglePlateDefect()
        Dim tempAnnStruct = New AnnularStruct()
        Panel25.Visible = True
        Dim X As Double, Y As Double
        Try
            X = Measure_ConvertToMM(CDbl(TextBox31.Text))
        Catch ex As Exception
            MsgBox("X is not a numeric value")
            Exit Sub
        End Try
        Try
            Y = Measure_ConvertToMM(CDbl(TextBox32.Text))
        Catch ex As Exception
            MsgBox("Y is not a numeric value")
            Exit Sub
        End Try
        Dim disc_origin As Point
        disc_origin = GetOriginOfPlate_EditPlate()
        Dim polygon_position As Point
        polygon_position = CalculatePolygonPlatePosition(EditRow, EditPlate)

        Dim x1 As Double = disc_origin.X
        Dim x2 As Double = SinglePlateStruct.EditPlate.Row
        Dim x3 As Double = polygon_position.X
        Dim y1 As Double = disc_origin.Y
        Dim y2 As Double = SinglePlateStruct.EditPlate.Plate
        Dim y3 As Double = polygon_position.Y


        ReDim Preserve CommonAtt.PolygonPoints(4), CommonAtt.polyPoints(4)
        Dim tempclick As Double = X
        Dim tempclick2 As Double = Y
        Dim tempdiscrow As Double = SinglePlateStruct.EditPlate.Row
        Dim tempdiscplate As Double = SinglePlateStruct.EditPlate.Plate
        Dim tempPolyWidth As Integer
        Dim tempPolyHeight As Integer

        Try
            ' With Option Strict Off, assigning the Double size to an Integer rounds it (halves to
            ' even). An out-of-range value throws, which sends control to the Catch.
            tempPolyWidth = Width_of_Single_Discontinuity_For_Annular
            tempPolyHeight = Height_of_Single_Discontinuity_For_Annular

        Catch ex As Exception
            Width_of_Single_Discontinuity_For_Annular = Prev_Width_of_Single_Discontinuity_For_Annular
            Height_of_Single_Discontinuity_For_Annular = Prev_Height_of_Single_Discontinuity_For_Annular
            Button54.Text = "Add Single discontinuity"
            MessageBox.Show("Invalid width or height for single discontinuity", "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub

        End Try

        Prev_Width_of_Single_Discontinuity_For_Annular = Width_of_Single_Discontinuity_For_Annular
        Prev_Height_of_Single_Discontinuity_For_Annular = Height_of_Single_Discontinuity_For_Annular

        StatusBar1.Panels(1).Text = "From plate reference, X: " & Measure_Display(tempclick) & ", Y: " & Measure_Display(tempclick2)

        CommonAtt.PolygonPoints(1).X = tempclick - (tempPolyWidth / 2)
        CommonAtt.PolygonPoints(1).Y = tempclick2 - (tempPolyHeight / 2)
        CommonAtt.PolygonPoints(2).X = tempclick + (tempPolyWidth / 2)
        CommonAtt.PolygonPoints(2).Y = tempclick2 - (tempPolyHeight / 2)
        CommonAtt.PolygonPoints(3).X = tempclick + (tempPolyWidth / 2)
        CommonAtt.PolygonPoints(3).Y = tempclick2 + (tempPolyHeight / 2)
        CommonAtt.PolygonPoints(4).X = tempclick - (tempPolyWidth / 2)
        CommonAtt.PolygonPoints(4).Y = tempclick2 + (tempPolyHeight / 2)

        Dim soundnotify2 As New Sound
        Try
            soundnotify2.PlaySoundFile(Application.StartupPath & "\sounds\NIMClick.wav")
        Catch ex As Exception
        End Try

        Button54.Text = "Add Single discontinuity"
        MenuItem29.PerformClick()

        Panel25.Visible = False
        Button54.Text = "Add Single discontinuity"
        SingleDefect = False
        Label188.Visible = False
    End Sub
    ''' <summary>
    ''' Screen-coordinate plate form. The pixel offset from the edit plate's origin is divided by
    ''' the edit scale and multiplied by the matching coordinate of CalculatePolygonPlatePosition,
    ''' with Y inverted for screen direction. E.g. x_in 260, origin X 200, scale 0.5 and a position
    ''' X of 1 give 120. Math.Round rounds halves to even, so both coordinates are whole numbers
    ''' before the corners are built.
    ''' </summary>
    Public Sub AddSinglePlateDefect(ByVal x_in As Integer, ByVal Y_in As Integer)
        Dim tempAnnStruct = New AnnularStruct()
        Panel25.Visible = True

        Dim X As Integer
        Dim disc_origin As Point
        disc_origin = GetOriginOfPlate_EditPlate()
        Dim polygon_position As Point
        polygon_position = CalculatePolygonPlatePosition(EditRow, EditPlate)

        X = Round((x_in - disc_origin.X) / (SinglePlateStruct.EditPlate.Scale) * polygon_position.X)
        Dim Y As Integer = Round((disc_origin.Y - Y_in) / (SinglePlateStruct.EditPlate.Scale) * polygon_position.Y)


        Dim tempclick As Single = X
        Dim tempclick2 As Single = Y
        ReDim Preserve CommonAtt.PolygonPoints(4), CommonAtt.polyPoints(4)
        Dim tempPolyWidth As Integer
        Dim tempPolyHeight As Integer

        Try
            tempPolyWidth = Convert.ToInt32(Width_of_Single_Discontinuity_For_Annular)
            tempPolyHeight = Convert.ToInt32(Height_of_Single_Discontinuity_For_Annular)

        Catch ex As Exception
            Width_of_Single_Discontinuity_For_Annular = Prev_Width_of_Single_Discontinuity_For_Annular
            Height_of_Single_Discontinuity_For_Annular = Prev_Height_of_Single_Discontinuity_For_Annular
            Button54.Text = "Add Single discontinuity"
            MessageBox.Show("Invalid width or height for single discontinuity", "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub

        End Try

        Prev_Width_of_Single_Discontinuity_For_Annular = Width_of_Single_Discontinuity_For_Annular
        Prev_Height_of_Single_Discontinuity_For_Annular = Height_of_Single_Discontinuity_For_Annular

        StatusBar1.Panels(1).Text = "From plate reference, X: " & Measure_Display(tempclick) & ", Y: " & Measure_Display(tempclick2)

        CommonAtt.PolygonPoints(1).X = tempclick - (tempPolyWidth / 2)
        CommonAtt.PolygonPoints(1).Y = tempclick2 - (tempPolyHeight / 2)
        CommonAtt.PolygonPoints(2).X = tempclick + (tempPolyWidth / 2)
        CommonAtt.PolygonPoints(2).Y = tempclick2 - (tempPolyHeight / 2)
        CommonAtt.PolygonPoints(3).X = tempclick + (tempPolyWidth / 2)
        CommonAtt.PolygonPoints(3).Y = tempclick2 + (tempPolyHeight / 2)
        CommonAtt.PolygonPoints(4).X = tempclick - (tempPolyWidth / 2)
        CommonAtt.PolygonPoints(4).Y = tempclick2 + (tempPolyHeight / 2)

        Dim soundnotify2 As New Sound
        Try
            soundnotify2.PlaySoundFile(Application.StartupPath & "\sounds\NIMClick.wav")
        Catch ex As Exception
        End Try

        Button54.Text = "Add Single discontinuity"
        MenuItem29.PerformClick()

        Panel25.Visible = False
        Button54.Text = "Add Single discontinuity"
        SingleDefect = False
        Label188.Visible = False
    End Sub

    ''' <summary>
    ''' Dispatches the typed-coordinate add to the annular or the plate version according to
    ''' CommonAtt.DrawAnnularPlate.
    ''' </summary>
    Private Sub Button56_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button56.Click
        If CommonAtt.DrawAnnularPlate = True Then
            AddSingleAnnularDefect()
            Exit Sub
        End If
        AddSinglePlateDefect()
    End Sub

    ''' <summary>
    ''' Cancels single-discontinuity mode without adding anything, returning the UI to its unarmed
    ''' state.
    ''' </summary>
    Private Sub Button57_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button57.Click
        GroupBox9.Enabled = True
        Label188.Visible = False
        Panel25.Visible = False
        Button54.Text = "Add Single discontinuity"
        SingleDefect = False
        MenuItem72.Text = "Add Single discontinuity"
    End Sub
    Private Sub MenuItem22_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem22.Click
        Call ReturnToMainView_From_Vac()
    End Sub
    ''' <summary>
    ''' Redraws the vacuum view at zoom ZoomAppru with no scroll offset. The caller's scroll offsets
    ''' and zoom are saved before DrawVac and put back after it. With no Try, an exception from
    ''' DrawVac leaves the offsets at zero, the zoom changed and the wait cursor showing.
    ''' </summary>
    Private Sub ReturnToMainView_From_Vac()
        Button58.Visible = False
        Dim Vac As New Vacuum(Me, PictureBox11, StatusBar1, VacInfoLabel, VacMenu)
        PlateDoubleClicked = False
        ShowVacPlate = False
        Me.Cursor = Cursors.WaitCursor
        Dim tempscrolloffsetX As Integer = ScrollOffsetX
        Dim tempscrolloffsetY As Integer = ScrollOffsetY
        Dim tempzoomfactor As Double = CommonAtt.ZoomFactor
        ScrollOffsetX = 0
        ScrollOffsetY = 0
        CommonAtt.ZoomFactor = ZoomAppru
        Vac.DrawVac(PictureBox11, PictureBox1)
        ' VACBMP is assigned to PictureBox11 only after DrawVac has returned.
        PictureBox11.Image = VACBMP
        ScrollOffsetX = tempscrolloffsetX
        ScrollOffsetY = tempscrolloffsetY
        CommonAtt.ZoomFactor = tempzoomfactor
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Button58_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button58.Click
        ReturnToMainView_From_Vac()
    End Sub

    ''' <summary>
    ''' TrackBar20 holds the scale in tenths: a value of 25 gives 2.5. That value becomes
    ''' EditPlateScale and is shown in the status bar before the edit plate is redrawn. Update
    ''' paints at once so the view follows the drag.
    ''' </summary>
    Private Sub TrackBar20_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar20.Scroll
        Dim plateDrawer As New DrawPlate()
        Dim Val As Double = TrackBar20.Value / 10
        EditPlateScale = Val
        StatusBar1.Panels(0).Text = CStr(Val)
        plateDrawer.DrawEditPlate(EditRow, EditPlate, PictureBox10, Val, False)
        Call PictureBox10.Update()
    End Sub
End Class
