' Switches the form between millimetre and inch display and handles several other controls:
' pasting patch plates, choosing the patch shape, toggling UT prove-ups and moving tracks on the
' edited plate. Unit state lives in Common.CommonAtt. SetMetric and SetImperial first set
' CurrentUnits, then let ChangeTextBoxes pass every numeric box through Measure_Toggle, which
' compares CurrentUnits with PreviousUnits, and only at the end record PreviousUnits.
' Measure_Display turns a millimetre value into the current unit for showing, and
' Measure_ConvertToMM turns a typed value back into millimetres. Pasting remembers the last target
' in form fields, so repeated pastes onto the same annular or plate step by a fixed offset. The
' prove-up menu ticks follow CheckBox25 through its CheckedChanged event.
Imports FloormapVS.Common.CommonStructures
Imports FloormapVS.Classes

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shape given to new and changed patch plates (ComboBox17).
    ''' </summary>
    Private PatchPlateType As Patch.PatchShape
    ''' <summary>
    ''' Where the last patch plate was pasted (-1 = not there): another paste there is moved by
    ''' OffsetForCopiedPatch (mm) so it does not cover the previous copy.
    ''' </summary>
    Private PlatePatch_LastAnnular As Integer = -1, PlatePatch_LastRow As Integer = -1, PlatePatch_LastPlate As Integer = -1
    Const OffsetForCopiedPatch As Integer = 50
    ''' <summary>
    ''' Scratch field that StringToDouble writes and returns, so it only ever holds the most recent
    ''' parse.
    ''' </summary>
    Private TempStringToDouble As Double

#Region "Imperial/Metric Functions"
    ''' <summary>
    ''' CurrentUnits changes first and PreviousUnits only at the end, so during ChangeTextBoxes
    ''' Measure_Toggle still sees the old unit and converts inch values to millimetres. Choosing
    ''' Metric while already metric only re-rounds the boxes.
    ''' </summary>
    Sub SetMetric()
        Me.Cursor = Cursors.WaitCursor
        Common.CommonAtt.CurrentUnits = Common.Unit.Metric
        Common.CommonAtt.UnitTxt = "mm"
        ' dp is the number of rounding digits used by Measure_Display and Measure_Toggle, so it
        ' must be set before ChangeTextBoxes runs.
        Common.CommonAtt.dp = Common.CommonAtt.dp_mm
        Common.CommonAtt.ToInches = False
        MillimetersToolStripMenuItem.Checked = True
        ImperialToolStripMenuItem.Checked = False
        ChangeTextBoxes()
        DrawPlate_or_Annular()
        ' The defect list is rebuilt only when its panel is showing, so hidden lists keep their
        ' old unit text until they are next shown.
        If Panel_DefectList.Visible = True Then
            Cursor.Current = Cursors.WaitCursor
            ShowList(True)
            Cursor.Current = Cursors.Default
        End If

        Me.Cursor = Cursors.Default
        Common.CommonAtt.PreviousUnits = Common.Unit.Metric

        ' TrackBar21 steps scale with the unit: 200/20 here against 20/1 in SetImperial.
        TrackBar21.LargeChange = 200
        TrackBar21.SmallChange = 20
    End Sub

    Private Sub MillimetersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MillimetersToolStripMenuItem.Click
        SetMetric()
    End Sub

    Private Sub ImperialToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImperialToolStripMenuItem.Click
        SetImperial()
    End Sub

    ''' <summary>
    ''' The feet item also calls SetImperial, so CurrentUnits becomes Imperial (inches) and the
    ''' ImperialFeet branches are not reached from this menu.
    ''' </summary>
    Private Sub ImperialftToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImperialftToolStripMenuItem.Click
        SetImperial()
    End Sub

    Sub SetImperial()
        Me.Cursor = Cursors.WaitCursor
        Common.CommonAtt.CurrentUnits = Common.Unit.Imperial
        Common.CommonAtt.UnitTxt = "in"
        Common.CommonAtt.dp = Common.CommonAtt.dp_inch
        Common.CommonAtt.ToInches = True
        MillimetersToolStripMenuItem.Checked = False
        ImperialToolStripMenuItem.Checked = True
        ' The Imperial branch of Measure_Toggle treats the values in the boxes as millimetres and
        ' divides them by 25.4 unless the previous unit was already imperial.
        ChangeTextBoxes()
        DrawPlate_or_Annular()
        If Panel_DefectList.Visible = True Then
            Cursor.Current = Cursors.WaitCursor
            ShowList(True)
            Cursor.Current = Cursors.Default
        End If
        Me.Cursor = Cursors.Default
        ' Written last, after the redraws, for the same reason as in SetMetric.
        Common.CommonAtt.PreviousUnits = Common.Unit.Imperial

        TrackBar21.LargeChange = 20
        TrackBar21.SmallChange = 1
    End Sub

    ''' <summary>
    ''' Must run while CurrentUnits holds the new unit and PreviousUnits the old one. Each box is
    ''' parsed, toggled and written back, so a box whose text is not a number comes back as "0".
    ''' </summary>
    Sub ChangeTextBoxes()
        Label105.Text = Common.CommonAtt.UnitTxt
        Label24.Text = Common.CommonAtt.UnitTxt
        Label123.Text = Common.CommonAtt.UnitTxt
        Label124.Text = Common.CommonAtt.UnitTxt
        Label126.Text = Common.CommonAtt.UnitTxt
        Label189.Text = Common.CommonAtt.UnitTxt
        Label67.Text = Common.CommonAtt.UnitTxt
        Label106.Text = Common.CommonAtt.UnitTxt
        Label116.Text = "X Distance (" + Common.CommonAtt.UnitTxt + ")"
        Label115.Text = "Y Distance (" + Common.CommonAtt.UnitTxt + ")"
        Label55.Text = "Length (" + Common.CommonAtt.UnitTxt + ")"
        Label54.Text = "Width (" + Common.CommonAtt.UnitTxt + ")"
        Label27.Text = "Annular Width (" + Common.CommonAtt.UnitTxt + ")"
        Label28.Text = "Tank Diameter (" + Common.CommonAtt.UnitTxt + ")"
        Label176.Text = "Width (" + Common.CommonAtt.UnitTxt + ")"
        Label177.Text = "Height (" + Common.CommonAtt.UnitTxt + ")"
        ' Label196 is computed fresh from CompareBox through Measure_Display rather than toggled
        ' from its own text, so its value does not depend on PreviousUnits.
        Label196.Text = Measure_Display(CompareBox).ToString() + " " + Common.CommonAtt.UnitTxt

        TextBox2.Text = CStr(Measure_Toggle(StringToDouble(TextBox2.Text)))
        TextBox3.Text = CStr(Measure_Toggle(StringToDouble(TextBox3.Text)))
        TextBox4.Text = CStr(Measure_Toggle(StringToDouble(TextBox4.Text)))
        TextBox5.Text = CStr(Measure_Toggle(StringToDouble(TextBox5.Text)))
        TextBox6.Text = CStr(Measure_Toggle(StringToDouble(TextBox6.Text)))
        TextBox7.Text = CStr(Measure_Toggle(StringToDouble(TextBox7.Text)))
        TextBox9.Text = CStr(Measure_Toggle(StringToDouble(TextBox9.Text)))
        TextBox10.Text = CStr(Measure_Toggle(StringToDouble(TextBox10.Text)))
        ' Label190 is a label, yet it is toggled from its current text in the same way as the text
        ' boxes.
        Label190.Text = CStr(Measure_Toggle(StringToDouble(Label190.Text)))
        TextBox17.Text = CStr(Measure_Toggle(StringToDouble(TextBox17.Text)))
        TextBox18.Text = CStr(Measure_Toggle(StringToDouble(TextBox18.Text)))
        TextBox19.Text = CStr(Measure_Toggle(StringToDouble(TextBox19.Text)))
        TextBox22.Text = CStr(Measure_Toggle(StringToDouble(TextBox22.Text)))
        TextBox26.Text = CStr(Measure_Toggle(StringToDouble(TextBox26.Text)))
        TextBox29.Text = CStr(Measure_Toggle(StringToDouble(TextBox29.Text)))
        TextBox31.Text = CStr(Measure_Toggle(StringToDouble(TextBox31.Text)))
        TextBox32.Text = CStr(Measure_Toggle(StringToDouble(TextBox32.Text)))
        TextBox34.Text = CStr(Measure_Toggle(StringToDouble(TextBox34.Text)))
        TextBox35.Text = CStr(Measure_Toggle(StringToDouble(TextBox35.Text)))
    End Sub
    Public Function StringToDouble(Input As String) As Double
        Try
            TempStringToDouble = Convert.ToDouble(Input)
        Catch ex As Exception
            TempStringToDouble = 0
        End Try
        Return TempStringToDouble
    End Function

    ''' <summary>
    ''' Takes a millimetre value and rounds it in the current unit to CommonAtt.dp places. For
    ''' example, 100 in Imperial gives 100 / 25.4 = 3.937…, and 3048 in ImperialFeet gives 120 in /
    ''' 12 = 10. Any exception returns 0.
    ''' </summary>
    Function Measure_Display(Input As Double) As Double
        Try
            Select Case Common.CommonAtt.CurrentUnits
                Case Common.Unit.Metric
                    Return Math.Round(Input, Common.CommonAtt.dp)
                Case Common.Unit.Imperial
                    ' MMtoInch takes a Single, so the Double input is narrowed to single precision
                    ' before dividing.
                    Return Math.Round(MMtoInch(Input), Common.CommonAtt.dp)
                Case Common.Unit.ImperialFeet
                    Return Math.Round(MMtoInch(Input) / 12, Common.CommonAtt.dp)
                Case Else
                    Return Math.Round(Input, Common.CommonAtt.dp)
            End Select
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Same conversion, but rounded to the caller's digits and without the exception guard. A digit
    ''' count outside the 0–15 that Math.Round accepts throws to the caller.
    ''' </summary>
    Function Measure_Display(Input As Double, OverrideDecimalPlace As Integer) As Double
        Select Case Common.CommonAtt.CurrentUnits
            Case Common.Unit.Metric
                Return Math.Round(Input, OverrideDecimalPlace)
            Case Common.Unit.Imperial
                Return Math.Round(MMtoInch(Input), OverrideDecimalPlace)
            Case Common.Unit.ImperialFeet
                Return Math.Round(MMtoInch(Input) / 12, OverrideDecimalPlace)
            Case Else
                Return Math.Round(Input, OverrideDecimalPlace)
        End Select
    End Function


    ''' <summary>
    ''' Converts a value already in a box between the old and new units. For example, with
    ''' CurrentUnits Imperial and PreviousUnits Metric, 254 becomes 10. With Metric after Imperial,
    ''' 10 becomes 254. When both match, the value is only rounded.
    ''' </summary>
    Function Measure_Toggle(Input As Double) As Double
        'Converts directly in the MM mode<->inch mode
        Select Case Common.CommonAtt.CurrentUnits
            Case Common.Unit.Metric
                If Common.CommonAtt.PreviousUnits = Common.Unit.Metric Then
                    Return Math.Round(Input, Common.CommonAtt.dp)
                Else
                    Return Math.Round(InchtoMM(Input), Common.CommonAtt.dp)
                End If
            Case Common.Unit.Imperial
                If Common.CommonAtt.PreviousUnits = Common.Unit.Imperial Then
                    Return Math.Round(Input, Common.CommonAtt.dp)
                Else
                    Return Math.Round(MMtoInch(Input), Common.CommonAtt.dp)
                End If
            ' The feet branch ignores PreviousUnits and always treats the input as millimetres:
            ' 3048 gives 10.
            Case Common.Unit.ImperialFeet
                Return Math.Round(MMtoInch(Input) / 12, Common.CommonAtt.dp)
            ' Any other unit behaves like Metric.
            Case Else
                If Common.CommonAtt.PreviousUnits = Common.Unit.Metric Then
                    Return Math.Round(Input, Common.CommonAtt.dp)
                Else
                    Return Math.Round(InchtoMM(Input), Common.CommonAtt.dp)
                End If
        End Select
    End Function

    ''' <summary>
    ''' Inverse of Measure_Display for values typed by the user, without rounding. For example, 2
    ''' gives 50.8 in Imperial and 2 × 12 × 25.4 = 609.6 in ImperialFeet.
    ''' </summary>
    Function Measure_ConvertToMM(Input As Double) As Double
        Select Case Common.CommonAtt.CurrentUnits
            Case Common.Unit.Metric
                Return Input
            Case Common.Unit.Imperial
                Return InchtoMM(Input)
            Case Common.Unit.ImperialFeet
                Return FeetToMM(Input)
            Case Else
                Return Input
        End Select
    End Function

    ''' <summary>
    ''' These helpers take and return Single, so Double arguments lose precision on the way in.
    ''' Results carry single-precision error even though 25.4 is a Double literal.
    ''' </summary>
    Function MMtoInch(mm As Single) As Single
        Return (mm / 25.4)
    End Function
    Function InchtoMM(inch As Single) As Single
        Return inch * 25.4
    End Function
    Function FeetToMM(ft As Single) As Single
        Return ft * 12 * 25.4
    End Function


#End Region

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub Label176_Click(sender As Object, e As EventArgs) Handles Label176.Click

    End Sub

    Private Sub GroupBox27_Enter(sender As Object, e As EventArgs) Handles GroupBox27.Enter

    End Sub

    Private Sub Label188_Click(sender As Object, e As EventArgs) Handles Label188.Click

    End Sub

#Region "Paste Patch On Plates"
    ''' <summary>
    ''' Appends CopiedPatchPlate as a new patch on the current annular (when DrawAnnularPlate is
    ''' set) or on the current tank plate. It positions the new patch, makes the new patch the copy
    ''' source, redraws the view and records where the paste went.
    ''' </summary>
    Sub CopySelectedPatchPlate()
        ' An all-zero rectangle means nothing has been copied yet, so nothing is pasted.
        If CopiedPatchPlate.X = 0 And CopiedPatchPlate.Y = 0 And CopiedPatchPlate.Width = 0 And CopiedPatchPlate.Height = 0 Then
            Exit Sub
        End If
        If Common.CommonAtt.DrawAnnularPlate = True Then
            Try
                ' The annular array is grown so that AnnularIndex is a valid index. When the array
                ' is Nothing, reading Length throws and the catch below creates it, since ReDim
                ' Preserve on Nothing makes a new array.
                If AnnularPatch.AnnularPatches.Annular_Patch.Length <= Common.CommonAtt.AnnularIndex Then
                    ReDim Preserve AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex + 1)
                End If
            Catch ex As Exception
                ReDim Preserve AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex + 1)
            End Try
            Try
                ' CurrentPatch is the count of existing patches. After ReDim Preserve it becomes
                ' the index of the new last slot: with 3 patches the new one goes at index 3 and
                ' the array length becomes 4.
                CurrentPatch = AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate.Length
            Catch ex As Exception
                ' When PatchPlate is Nothing, a one-element array is made here, so CurrentPatch
                ' becomes 1 and the paste lands in the second slot.
                ReDim AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(0)
                CurrentPatch = AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate.Length
            End Try

            ReDim Preserve AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(CurrentPatch)
            AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).Comment = TrackBar21.Value
            AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(CurrentPatch) = CopiedPatchPlate
            ' A repeated paste on the same annular moves 50 right and 50 up (Y decreases) from the
            ' previous copy. Because of the reassignment below, a chain of pastes steps diagonally
            ' each time.
            If PlatePatch_LastAnnular = Common.CommonAtt.AnnularIndex Then
                AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).X += OffsetForCopiedPatch
                AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).Y -= OffsetForCopiedPatch
            Else
                Dim PatchX As Integer
                Dim PatchY As Integer
                ' Centres the patch in the annular view. For example, inner width 1000 at
                ' PlateViewScale 2 gives 500 / 2 = 250, and a patch 100 wide gets X = 250 − 50 =
                ' 200.
                PatchX = (Math.Abs(AnnularStruct.AnnPlate.innerRight - AnnularStruct.AnnPlate.innerLeft) / AnnularStruct.AnnPlate.PlateViewScale) / 2 - CopiedPatchPlate.Width / 2
                PatchY = (Math.Abs(AnnularStruct.AnnPlate.top - AnnularStruct.AnnPlate.bottom) / AnnularStruct.AnnPlate.PlateViewScale) / 2 - CopiedPatchPlate.Height / 2
                AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).X = PatchX
                AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).Y = PatchY
            End If
            ' The pasted patch becomes the new copy source, so the next offset is measured from it
            ' rather than from the original.
            CopiedPatchPlate = AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(CurrentPatch)
            DrawAnnularInPlateView()
            ' Recording the annular and clearing the plate indices means that a later paste onto
            ' any plate is centred rather than offset.
            PlatePatch_LastAnnular = Common.CommonAtt.AnnularIndex
            PlatePatch_LastRow = -1
            PlatePatch_LastPlate = -1
        Else
            Try
                ' Row and Plate in PlateCoor are 1-based, hence the −1 on every index. The
                ' count-and-grow steps match the annular branch.
                CurrentPatch = TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate.Length
            Catch ex As Exception
                ReDim TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(0)
                CurrentPatch = TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate.Length
            End Try
            ReDim Preserve TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch)
            TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch) = CopiedPatchPlate
            ' On the same plate, both X and Y grow by 50, unlike the annular branch where Y
            ' shrinks.
            If PlatePatch_LastRow = SinglePlateStruct.PlateCoor.Row - 1 And PlatePatch_LastPlate = SinglePlateStruct.PlateCoor.Plate - 1 Then
                TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).X += OffsetForCopiedPatch
                TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).Y += OffsetForCopiedPatch
            Else
                Dim PatchX As Integer
                Dim PatchY As Integer
                ' On a "V" plate the width runs along X and the length along Y; otherwise they
                ' swap. For example, a plate with PlateLen 6000 and PlateWidth 2000 that is not
                ' "V", with a 400 × 200 patch, gives X = 3000 − 200 = 2800 and Y = 1000 − 100 =
                ' 900. Assigning to Integer rounds any half values.
                If SinglePlateStruct.PlateCoor.PlateOrient = "V" Then
                    PatchX = SinglePlateStruct.PlateCoor.PlateWidth / 2 - CopiedPatchPlate.Width / 2
                    PatchY = SinglePlateStruct.PlateCoor.PlateLen / 2 - CopiedPatchPlate.Height / 2
                Else
                    PatchX = SinglePlateStruct.PlateCoor.PlateLen / 2 - CopiedPatchPlate.Width / 2
                    PatchY = SinglePlateStruct.PlateCoor.PlateWidth / 2 - CopiedPatchPlate.Height / 2
                End If
                TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).X = PatchX
                TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).Y = PatchY
            End If

            CopiedPatchPlate = TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch)
            ' The current scroll positions are stored as the previous ones before DrawPlate runs.
            SinglePlateStruct.PlateCoor.PreviousHScrollBarValue = SinglePlateStruct.PlateCoor.HorScroll
            SinglePlateStruct.PlateCoor.PreviousVScrollBarValue = SinglePlateStruct.PlateCoor.VertScroll
            Me.DrawPlate()
            ' Stored 0-based so they can be compared directly with PlateCoor.Row − 1 and
            ' PlateCoor.Plate − 1 on the next paste.
            PlatePatch_LastRow = SinglePlateStruct.PlateCoor.Row - 1
            PlatePatch_LastPlate = SinglePlateStruct.PlateCoor.Plate - 1
            PlatePatch_LastAnnular = -1
        End If
        ' Cleared after either branch, so a paste also ends any patch mouse-down state.
        PatchPlateMouseDown = False
    End Sub
#End Region

    Private Sub Button71_Click(sender As Object, e As EventArgs) Handles Button71.Click
        CopySelectedPatchPlate()
    End Sub

    Private Sub ComboBox17_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox17.SelectedIndexChanged

        ' The list index is cast straight to the enum. This matches only while the enum values run
        ' 0, 1, 2… in the order PopulatePatchPlateCombobox added them.
        PatchPlateType = ComboBox17.SelectedIndex
        ' Any failure, such as no patch at CurrentPatch or a plate index out of range, is
        ' swallowed, leaving the shape change unapplied without notice.
        Try
            If Common.CommonAtt.DrawAnnularPlate = True Then

                If AnnularPatch.AnnularPatches.Annular_Patch Is Nothing = True Then
                    Exit Sub
                End If
                ' Changes the patch at CurrentPatch as it stands, which after a paste is the newly
                ' pasted patch.
                AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).PatchShape = PatchPlateType
                Dim Annular As New DrawAnnulars
                ' The annular is drawn into the shared PLATEBMP, and a clone of it is handed to
                ' PictureBox3.
                Common.CommonAttributes.PLATEBMP = Annular.DrawAnnular(PictureBox3, Common.CommonAtt.AnnularScale, Common.CommonAtt.AnnularIndex, False, False).Clone
                UpdatePlateViewAnnularInformation()
                PictureBox3.Image = Common.CommonAttributes.PLATEBMP.Clone
            Else
                If TankData.Tank.Row Is Nothing = True Then
                    Exit Sub
                End If
                TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).PatchShape = PatchPlateType
                Dim Plate As New DrawPlate
                Plate.OnlyDraw(PictureBox3)
                PictureBox3.Update()

            End If

            CopyCurrentPatchPlate(CurrentPatch)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub PopulatePatchPlateCombobox()
        ComboBox17.Items.Clear()
        ' Items are the enum values themselves, added in Enum.GetValues order (ascending by
        ' value).
        For Each PatchValue As Patch.PatchShape In System.Enum.GetValues(GetType(Patch.PatchShape))
            ComboBox17.Items.Add(PatchValue)
        Next
        ' Both the visible text and PatchPlateType start as Rectangle, so new patches default to
        ' that shape before any selection.
        ComboBox17.Text = System.Enum.GetName(GetType(Patch.PatchShape), Patch.PatchShape.Rectangle)
        PatchPlateType = System.Enum.Parse(GetType(Patch.PatchShape), Patch.PatchShape.Rectangle)
    End Sub

    Private Sub MenuItem107_Click(sender As Object, e As EventArgs) Handles MenuItem107.Click
        CopySelectedPatchPlate()
    End Sub

    Private Sub GroupBox30_Enter(sender As Object, e As EventArgs) Handles GroupBox30.Enter

    End Sub

    Private Sub Panel2_MouseEnter(sender As Object, e As EventArgs) Handles Panel2.MouseEnter
        ' Update repaints at once, so the label disappears before the next event is handled.
        Label113.Visible = False
        Label113.Update()
    End Sub

    Private Sub RadioButton38_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton38.CheckedChanged
        ' CheckedChanged also fires when the button is unchecked; only the checked case switches
        ' the tank to custom row/plate text and turns the other two text modes off.
        If RadioButton38.Checked = True Then
            Panel53.Visible = True
            Panel55.Visible = True
            Common.CommonAtt.RowPlateText = False
            TankData.Tank.RowPlateRasterText = False
            TankData.Tank.RowPlateNumbering = False
            TankData.Tank.RowPlateCUSTOMText = True
            ComboBox15.Text = RowPlateNumberingClass.RowPlateToNumber(Common.CommonAtt.CurrRow, Common.CommonAtt.CurrPlate)
            ' The tank is redrawn only once LoadFlag is set; otherwise only the flags and
            ' ComboBox15 change.
            If Common.CommonAtt.LoadFlag = True Then
                Me.Cursor = Cursors.WaitCursor
                DrawTank()
                Me.Cursor = Cursors.Default
            End If
        End If
    End Sub

    Private Sub CheckBox24_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox24.CheckedChanged
        If CheckBox24.Checked = True Then
            Common.CommonAtt.CustomisePlateText = True
            ' Panel64 is disabled while customised plate text is on, and enabled otherwise.
            Panel64.Enabled = False
        Else
            Common.CommonAtt.CustomisePlateText = False
            Panel64.Enabled = True
        End If
        Dim pl As New PlateLayout
        ' The scroll offsets are reset from the layout scroll bars and the previous whole-tank
        ' position is zeroed, so DrawLayout redraws from the current scroll position.
        Common.CommonAtt.ScrollOffsetX = Common.CommonAtt.LayoutHScrollBarValue
        Common.CommonAtt.ScrollOffsetY = Common.CommonAtt.LayoutVScrollBarValue
        PrevAllTankX = 0
        PrevAllTankY = 0

        pl.DrawLayout(LayoutPic, False)
    End Sub

    Private Sub Form1_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp

    End Sub

    Private Sub LayoutPic_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles LayoutPic.PreviewKeyDown
    End Sub

    Private Sub GroupBox26_Enter(sender As Object, e As EventArgs) Handles GroupBox26.Enter

    End Sub

    Private Sub MenuItem108_Click(sender As Object, e As EventArgs) Handles MenuItem108.Click

        ' UpdateUTProveUp flips the flag and sets CheckBox25. The checkbox event then updates the
        ' ticks too, so this explicit call repeats that work.
        UpdateUTProveUp()
        UpdateUTProveUpMenuTicks()
        RedrawAnnularPlate()
        PictureBox10.Update()

    End Sub

    Private Sub MenuItem109_Click(sender As Object, e As EventArgs) Handles MenuItem109.Click
        ' The menu ticks here come only from CheckBox25_CheckedChanged, which fires because
        ' UpdateUTProveUp always changes the checkbox state.
        UpdateUTProveUp()
        RedrawEditPlate()
        PictureBox10.Update()
    End Sub

    ''' <summary>
    ''' Flips DrawUTProveUps and mirrors it into CheckBox25. Because the flag is toggled first, the
    ''' checkbox always changes and its CheckedChanged handler runs.
    ''' </summary>
    Private Sub UpdateUTProveUp()

        If Common.CommonAtt.DrawUTProveUps = True Then
            Common.CommonAtt.DrawUTProveUps = False
        Else
            Common.CommonAtt.DrawUTProveUps = True
        End If
        If Common.CommonAtt.DrawUTProveUps = True Then
            CheckBox25.Checked = True
        Else
            CheckBox25.Checked = False
        End If
    End Sub
    Private Sub UpdateUTProveUpMenuTicks()
        If Common.CommonAtt.DrawUTProveUps = True Then
            MenuItem108.Checked = True
            MenuItem109.Checked = True
            MenuItem110.Checked = True
        Else
            MenuItem108.Checked = False
            MenuItem109.Checked = False
            MenuItem110.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Sets the flag from the checkbox, keeps all three menu ticks in step and redraws only when
    ''' the selected tab's caption is "Tank View".
    ''' </summary>
    Private Sub CheckBox25_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox25.CheckedChanged
        If CheckBox25.Checked = True Then
            Common.CommonAtt.DrawUTProveUps = True
        Else
            Common.CommonAtt.DrawUTProveUps = False
        End If
        UpdateUTProveUpMenuTicks()
        If TabControl1.SelectedTab.Text = "Tank View" Then
            Me.Cursor = Cursors.WaitCursor
            DrawZoomingMouseUp()

            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub MenuItem110_Click(sender As Object, e As EventArgs) Handles MenuItem110.Click
        UpdateUTProveUp()
        DrawPlate_or_Annular()

    End Sub

    Private Sub TabControl1_SizeChanged(sender As Object, e As EventArgs) Handles TabControl1.SizeChanged
    End Sub

    Private Sub TabControl1_QueryContinueDrag(sender As Object, e As QueryContinueDragEventArgs) Handles TabControl1.QueryContinueDrag

    End Sub

    Private Sub MenuItem112_Click(sender As Object, e As EventArgs) Handles MenuItem112.Click
        ' The direction is stored in CommonAtt as well as passed to MoveTrack.
        Common.CommonAtt.MoveTrackDirection = Common.MoveTrackDirection.Up
        MoveTrack(Common.MoveTrackDirection.Up)
        RedrawEditPlate()

    End Sub

    Private Sub MenuItem113_Click(sender As Object, e As EventArgs) Handles MenuItem113.Click
        Common.CommonAtt.MoveTrackDirection = Common.MoveTrackDirection.Down
        MoveTrack(Common.MoveTrackDirection.Down)
        RedrawEditPlate()
    End Sub

    ''' <summary>
    ''' Rebuilds the edited plate's Track array and renumbers each NotsArr entry's TrackNumber to
    ''' its new 1-based position.
    ''' </summary>
    Private Sub MoveTrack(Direction As Common.MoveTrackDirection)
        Dim Change As Integer = 0
        Dim arrSize As Integer = SinglePlateStruct.EditPlate.Track.Length
        ' Up keeps the array length. If the track at TrackToMove_Index − 1 has Length <= 0, it is
        ' dropped and every later track moves one slot earlier, leaving the last slot default. For
        ' example, with A, B (empty), C and TrackToMove_Index 2, the result is A, C, default.
        ' Otherwise the array is copied unchanged.
        If Direction = Common.MoveTrackDirection.Up Then
            Try
                Dim MoveTracks(arrSize - 1) As DataStruct.Track

                For i = 0 To MoveTracks.Length - 1
                    If i = Common.CommonAtt.TrackToMove_Index - 1 Then
                        If TankData.Tank.Row(SinglePlateStruct.EditPlate.Row).Plates(SinglePlateStruct.EditPlate.Plate).Track(i).Length <= 0 Then
                            Change += 1
                        End If
                    End If
                    ' Once Change is 1, the last slot has no source track and stays at its default
                    ' value.
                    If i + Change <= MoveTracks.Length - 1 Then
                        MoveTracks(i) = TankData.Tank.Row(SinglePlateStruct.EditPlate.Row).Plates(SinglePlateStruct.EditPlate.Plate).Track(i + Change)
                    End If
                    ' The renumbering fails for tracks with no NotsArr, such as the default last
                    ' slot; that exception is ignored.
                    Try
                        For j = 0 To MoveTracks(i).NotsArr.Length - 1
                            MoveTracks(i).NotsArr(j).TrackNumber = i + 1
                        Next
                    Catch ex As Exception

                    End Try
                Next
                TankData.Tank.Row(SinglePlateStruct.EditPlate.Row).Plates(SinglePlateStruct.EditPlate.Plate).Track = MoveTracks
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try
        Else
            ' Down makes an array one longer and leaves a default track at TrackToMove_Index,
            ' pushing that track and all later ones one slot further. For example, A, B, C with
            ' index 1 becomes A, default, B, C.
            Dim MoveTracks(arrSize) As DataStruct.Track

            For i = 0 To MoveTracks.Length - 1
                If i = Common.CommonAtt.TrackToMove_Index Then
                    Change += 1
                Else
                    If i <= TankData.Tank.Row(SinglePlateStruct.EditPlate.Row).Plates(SinglePlateStruct.EditPlate.Plate).Track.Length Then
                        MoveTracks(i) = TankData.Tank.Row(SinglePlateStruct.EditPlate.Row).Plates(SinglePlateStruct.EditPlate.Plate).Track(i - Change)
                        Try
                            For j = 0 To MoveTracks(i).NotsArr.Length - 1
                                MoveTracks(i).NotsArr(j).TrackNumber = i + 1
                            Next
                        Catch ex As Exception

                        End Try
                    End If
                End If

            Next
            TankData.Tank.Row(SinglePlateStruct.EditPlate.Row).Plates(SinglePlateStruct.EditPlate.Plate).Track = MoveTracks
        End If

    End Sub

    ''' <summary>
    ''' Returns True when the file was deleted or did not exist, and False only when an exception
    ''' was raised. FilePath is ByRef but never reassigned.
    ''' </summary>
    Private Function DeleteFile(ByRef FilePath As String) As Boolean
        Try
            If IO.File.Exists(FilePath) = True Then
                IO.File.Delete(FilePath)
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function


End Class
