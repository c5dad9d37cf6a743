''' <summary>
''' Dialog that shifts the stored loss values of discontinuities by a percentage and deletes
''' discontinuities outside a loss range, working directly on the shared TankData model. Radio
''' buttons set the mode flags (one plate, whole tank, all annulars, one annular), ComboBox4 picks
''' the surface, and the row and plate combos pick the target plate. Button2_Click copies the slider
''' into Common.CommonAtt and then calls PercentageModifier or PercentageModifier_Annulars, which
''' add a delta to each qualifying defect's Loss, log each change through EditDataStats and redraw
''' the parent form's pictures. Deltas are measured against last-applied values kept in
''' Common.CommonAtt and in per-plate and per-annular offsets, so applying again moves losses by the
''' difference instead of stacking the full value. GetOriginalPercentageOffset reads those offsets
''' back to place the slider, and Button1_Click deletes plate or annular discontinuities below one
''' threshold and above another after a confirmation.
''' </summary>
Public Class Form3

    ''' <summary>
    ''' True only after RadioButton2 fires; PercentageModifier then changes just the plate picked in
    ''' ComboBox1 and ComboBox2 instead of looping over every row and plate.
    ''' </summary>
    Private PlateModify As Boolean
    Private AllAnnularModify As Boolean
    Private SingleAnnularModify As Boolean 'as annulars are a collection, single needs to be treated differently
    ''' <summary>
    ''' Sends Button2_Click down the annular path, so the slider is stored in PercentModify_Annular
    ''' and PercentageModifier_Annulars runs instead of PercentageModifier.
    ''' </summary>
    Private AnnularModify As Boolean
    ''' <summary>
    ''' Stays False until FillRowCombo finishes, so the combo selection handlers ignore the
    ''' selection changes raised while the combos are first filled.
    ''' </summary>
    Private StartFlag As Boolean
    'Percentage offset deletion variables
    Private LowThreshold As Integer = 20
    ''' <summary>
    ''' Upper bound of the deletion range; the _Prev fields keep the last values that converted, and
    ''' Button1_Click restores them when a text box holds something that can't be converted.
    ''' </summary>
    Private HighThreshold As Integer = 100
    Private LowThreshold_Prev As Integer = 20
    Private HighThreshold_Prev As Integer = 100
    ''' <summary>
    ''' False until RadioButton5 is checked, so without a choice Button1_Click deletes from
    ''' annulars.
    ''' </summary>
    Private DeleteFromPlates As Boolean
    ''' <summary>
    ''' Surface filter read by both PerfromPercentageChange overloads and by every offset lookup; it
    ''' starts as Both, while ComboBox4 maps unknown indexes to Bottom.
    ''' </summary>
    Private SurfaceDefectsToModify As Common.SurfaceType = Common.SurfaceType.Both

    Public Sub New()

        ' This call is required by the windows form designer.
        InitializeComponent()
        ' Filling the combos here, right after InitializeComponent, gives Form3_Load a selected
        ' row and plate to read the starting offset from.
        FillRowCombo()
    End Sub

    ''' <summary>
    ''' Lists rows as 1-based numbers, selects row 1 and fills the plate combo for it, and sets
    ''' StartFlag only at the end so the selection handlers stay inactive during the fill.
    ''' </summary>
    Public Sub FillRowCombo() ' Fill Rowdata dependant  - this allows row removal etc
        ComboBox1.Items.Clear()
        Dim LocalTankData As New TankData
        Dim row As Integer = 0
        For row = 0 To TankData.Tank.Row.Length - 1
            ComboBox1.Items.Add(row + 1)
        Next
        ' Items.Item(0) throws when the tank has no rows, and nothing in this method catches it.
        ComboBox1.Text = CStr(ComboBox1.Items.Item(0))
        FillPlateCombo(CInt((ComboBox1.Items.Item(0))))
        StartFlag = True

    End Sub

    ''' <summary>
    ''' Lists annulars as 1-based numbers and selects the first; ComboBox3's text is what the
    ''' single-annular branch of PercentageModifier_Annulars converts back to an index.
    ''' </summary>
    Public Sub FillAnnularCombo() ' Fill Rowdata dependant  - this allows row removal etc
        ComboBox3.Items.Clear()
        Try
            Dim track As Integer = 0
            For track = 0 To TankData.Annular_tracks.Annular.Length - 1
                ComboBox3.Items.Add(track + 1)
            Next
            ComboBox3.Text = CStr(ComboBox3.Items.Item(0))
        Catch ex As Exception
            ComboBox3.Items.Clear()
            ComboBox3.Text = ""
        End Try

    End Sub

    ''' <summary>
    ''' Row is 1-based, matching the numbers shown in ComboBox1, so Row 1 reads Tank.Row(0); plate 1
    ''' is then selected.
    ''' </summary>
    Public Sub FillPlateCombo(ByVal Row As Integer) ' Fill Rowdata dependant  - this allows row removal etc
        Dim LocalTankData As New TankData
        Dim plate As Integer = 0
        ComboBox2.Items.Clear()
        For plate = 0 To TankData.Tank.Row(Row - 1).Plates.Length - 1
            ComboBox2.Items.Add(plate + 1)
        Next
        ComboBox2.Text = CStr(ComboBox2.Items.Item(0))
    End Sub

    Private Sub TrackBar6_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar6.Scroll

        ' Positive values get an explicit "+ " and negative ones already carry their minus sign
        ' from CStr: 5 shows "Original Value + 5 %" and -5 shows "Original Value -5 %".
        If TrackBar6.Value >= 0 Then
            Label1.Text = "Original Value + " + CStr(TrackBar6.Value) + " %"
        Else
            Label1.Text = "Original Value " + CStr(TrackBar6.Value) + " %"
        End If

    End Sub

    Private Sub TrackBar6_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrackBar6.MouseUp

    End Sub

    ''' <summary>
    ''' Decides whether a plate or annular defect falls under the chosen surface by its TopOrBottom
    ''' code; any code not listed under the current case returns False and leaves the defect
    ''' unchanged.
    ''' </summary>
    Private Function PerfromPercentageChange(ByVal Defect As DataStruct.Defect) As Boolean

        Select Case SurfaceDefectsToModify

            Case Common.SurfaceType.Both
                ' Under Both only the codes 150, 100 and 0 qualify, so a defect with any other
                ' code is skipped even when every surface is chosen.
                If Defect.TopOrBottom = 150 Then Return True
                If Defect.TopOrBottom = 100 Then Return True
                If Defect.TopOrBottom = 0 Then Return True

            Case Common.SurfaceType.Top
                If Defect.TopOrBottom = 100 Then Return True

            Case Common.SurfaceType.Bottom
                If Defect.TopOrBottom = 0 Then Return True

        End Select
        Return False

    End Function

    ''' <summary>
    ''' Transverse overload: unlike the Defect overload, Both accepts every TransDefect whatever its
    ''' TopOrBottom code, while Top and Bottom still need 100 and 0.
    ''' </summary>
    Private Function PerfromPercentageChange(ByVal Defect As DataStruct.TransDefect) As Boolean

        Select Case SurfaceDefectsToModify

            Case Common.SurfaceType.Both
                Return True

            Case Common.SurfaceType.Top
                If Defect.TopOrBottom = 100 Then Return True

            Case Common.SurfaceType.Bottom
                If Defect.TopOrBottom = 0 Then Return True

        End Select
        Return False

    End Function

    ''' <summary>
    ''' The parameter shares its name with the field, but PerfromPercentageChange reads the form's
    ''' field; Button2_Click passes that same field, so both hold the same value.
    ''' </summary>
    Private Sub PercentageModifier_Annulars(ByVal SurfaceDefectsToModify As Common.SurfaceType)
        Dim LocalTankData As New TankData
        Dim row As Integer
        Dim plate As Integer
        Dim track As Integer
        Dim defect As Integer
        Dim NewLoss As Integer
        Dim ValueToModify As Integer
        Dim stats As New EditDataStats

        Try


            If SingleAnnularModify Then 'only require single annular
                Dim single_annular As Integer
                Try
                    ' A blank or non-numeric ComboBox3 leaves at once, before any loss changes,
                    ' redraw or cursor reset; Button2_Click puts the cursor back afterwards.
                    single_annular = Convert.ToInt32(ComboBox3.Text) - 1
                Catch ex As Exception
                    Exit Sub
                End Try

                ' Example: PercentModify_Annular 15 and PrevPercentModify_Annular 5 give 10; if
                ' this annular's stored PercentageOffset is 4, each qualifying loss rises by 10 -
                ' 4 = 6 and the offset becomes 10.
                ValueToModify = Common.CommonAtt.PercentModify_Annular - Common.CommonAtt.PrevPercentModify_Annular

                For track = 0 To TankData.Annular_tracks.Annular(single_annular).Annular_track.Length - 1
                    Try
                        For defect = 0 To TankData.Annular_tracks.Annular(single_annular).Annular_track(track).DefectArr.Length - 1
                            ' Entries whose Distance or Channel is zero are skipped; both must be
                            ' non-zero for the loss to change.
                            If TankData.Annular_tracks.Annular(single_annular).Annular_track(track).DefectArr(defect).Distance <> 0 And TankData.Annular_tracks.Annular(single_annular).Annular_track(track).DefectArr(defect).Channel <> 0 Then
                                If PerfromPercentageChange(TankData.Annular_tracks.Annular(single_annular).Annular_track(track).DefectArr(defect)) Then
                                    'add stats
                                    NewLoss = TankData.Annular_tracks.Annular(single_annular).Annular_track(track).DefectArr(defect).Loss + ValueToModify - TankData.Annular_tracks.Annular(single_annular).PercentageOffset
                                    stats.ModifyStats(1, 1, CStr(track), TankData.Annular_tracks.Annular(single_annular).Annular_track(track).DefectArr(defect).Loss, NewLoss, False)
                                    TankData.Annular_tracks.Annular(single_annular).Annular_track(track).DefectArr(defect).Loss = NewLoss
                                End If
                            End If
                        Next
                    Catch
                    End Try
                Next
                ' Only this annular's offset is stored; PrevPercentModify_Annular stays as it was,
                ' so a later all-annulars apply still measures its gap from the older value.
                TankData.Annular_tracks.Annular(single_annular).PercentageOffset = ValueToModify
            Else  'all annulars
                Dim PercentageModification As Double
                Dim annular As Integer

                ' Gap between the new and last-applied annular value, added in full to every
                ' qualifying loss, for example 25 - 10 = 15.
                PercentageModification = Common.CommonAtt.PercentModify_Annular - Common.CommonAtt.PrevPercentModify_Annular

                ' The gap, not the absolute value, goes into CurrentPercentage_Annular.
                TankData.Tank.Stats.CurrentPercentage_Annular = CInt(PercentageModification)

                For annular = 0 To TankData.Annular_tracks.Annular.Length - 1
                    Try
                        ' Label update plus DoEvents repaint the form during the long loop;
                        ' Button2_Click has set Me.Enabled to False, so clicks handled by DoEvents
                        ' can't start a second run.
                        Label1.Text = "Please wait..." + Chr(13) + Chr(10) + "Modifying discontinuity percentage by " + TrackBar6.Value.ToString + "% on Row " + CStr(row) + ", Plate " + CStr(plate)
                        Label1.Update()
                        System.Windows.Forms.Application.DoEvents()
                        For track = 0 To TankData.Annular_tracks.Annular(annular).Annular_track.Length - 1
                            ' A failure inside one track skips the rest of that track's defects
                            ' and continues with the next track.
                            Try
                                For defect = 0 To TankData.Annular_tracks.Annular(annular).Annular_track(track).DefectArr.Length - 1
                                    If TankData.Annular_tracks.Annular(annular).Annular_track(track).DefectArr(defect).Distance <> 0 And TankData.Annular_tracks.Annular(annular).Annular_track(track).DefectArr(defect).Channel <> 0 Then
                                        If PerfromPercentageChange(TankData.Annular_tracks.Annular(annular).Annular_track(track).DefectArr(defect)) Then
                                            'add stats
                                            NewLoss = TankData.Annular_tracks.Annular(annular).Annular_track(track).DefectArr(defect).Loss + PercentageModification
                                            stats.ModifyStats(1, 1, CStr(track), TankData.Annular_tracks.Annular(annular).Annular_track(track).DefectArr(defect).Loss, NewLoss, False)
                                            TankData.Annular_tracks.Annular(annular).Annular_track(track).DefectArr(defect).Loss = NewLoss
                                        End If
                                    End If
                                Next
                            Catch
                            End Try
                        Next
                        '*******************************************************************************************
                        'now transverse - just ignore !!!
                        ' annular_tracks.data is the percentage of inner plate + inner plate offset (transvers score)
                        '*******************************************************************************************
                        System.Windows.Forms.Application.DoEvents()
                    Catch ex As Exception
                    End Try
                Next
                ' Recording the new value as the previous one makes the next apply move losses
                ' only by the difference; PreviousPercentage_Annular keeps a copy in the tank
                ' stats.
                Common.CommonAtt.PrevPercentModify_Annular = Common.CommonAtt.PercentModify_Annular
                TankData.Tank.Stats.PreviousPercentage_Annular = Common.CommonAtt.PrevPercentModify_Annular
            End If
        Catch ex As Exception
        End Try

        ' Redraw runs whether or not the modification succeeded, since every failure above is
        ' caught without leaving the method.
        System.GC.Collect()
        Dim FillGraphicData As New FillGraphicData
        FillGraphicData.FillControl(Forms.FormParent.PictureBox1, False, False, False)
        Dim DrawGraphicData As New DrawGraphicData
        DrawGraphicData.DrawControl(Forms.FormParent.PictureBox1, Forms.FormParent.CheckBox1.CheckState)
        Try
            Dim EditData As New EditData
            EditData.FillAnnularComboEditData(False)
            Dim g As Graphics
            g = Forms.FormParent.PictureBox10.CreateGraphics
            ' Refreshes the annular combo and redraws the annular onto PictureBox10 through a
            ' Graphics object that is disposed right after drawing.
            Forms.FormParent.DrawAnnular(g, Forms.FormParent.PictureBox10, True)
            g.Dispose()
        Catch ex As Exception
        End Try
        stats = Nothing
        Me.Cursor = Cursors.Default

    End Sub


    ''' <summary>
    ''' Applies the gap between PercentModify and the last applied value for the chosen surface: on
    ''' one plate (its own stored offset) when PlateModify is set, otherwise on every plate (the global Prev).
    ''' </summary>
    Private Sub PercentageModifier()
        Dim row As Integer
        Dim plate As Integer
        Dim track As Integer
        Dim defect As Integer
        Dim trans As Integer
        Dim NewLoss As Integer
        ' Each changed loss is passed to ModifyStats with its old and new value; the last argument
        ' is False for track defects and True for transverse ones.
        Dim stats As New EditDataStats

        Try

            If PlateModify Then

                Dim row_no As Integer
                Dim plate_no As Integer
                Dim PercentageModification As Integer

                Try
                    ' Combo text is 1-based, hence the -1; conversion failure leaves before any
                    ' change or redraw, and Button2_Click restores the cursor and Enabled state.
                    row_no = Convert.ToInt32(ComboBox1.Text) - 1
                    plate_no = Convert.ToInt32(ComboBox2.Text) - 1
                Catch ex As Exception
                    Exit Sub
                End Try

                ' The plate's offsets are absolute (the whole-tank branch stores them so too), so
                ' the target here is the slider value itself, not its gap from the global Prev.
                PercentageModification = Common.CommonAtt.PercentModify

                ' Top and Bottom each have their own stored offset, while Both uses the combined
                ' PercentageOffset, so the three are tracked separately and one surface's apply
                ' doesn't shift the others' base.
                Dim PlateOffset As Integer = If(SurfaceDefectsToModify = Common.SurfaceType.Top, TankData.Tank.Row(row_no).Plates(plate_no).PercentageOffsetTop, If(SurfaceDefectsToModify = Common.SurfaceType.Bottom, TankData.Tank.Row(row_no).Plates(plate_no).PercentageOffsetBottom, TankData.Tank.Row(row_no).Plates(plate_no).PercentageOffset))
                ' Worked example: PercentModify 30 and a stored offset of 20 (say from a whole-tank
                ' apply at 20) give +10. The plate's stored offset for the chosen surface is subtracted.
                For track = 0 To TankData.Tank.Row(row_no).Plates(plate_no).Track.Length - 1
                    Try
                        For defect = 0 To TankData.Tank.Row(row_no).Plates(plate_no).Track(track).DefectArr.Length - 1
                            ' Defect entries with Distance zero are skipped; annular entries also
                            ' need a non-zero Channel, plate entries don't.
                            If TankData.Tank.Row(row_no).Plates(plate_no).Track(track).DefectArr(defect).Distance <> 0 Then
                                If PerfromPercentageChange(TankData.Tank.Row(row_no).Plates(plate_no).Track(track).DefectArr(defect)) Then
                                    'add stats
                                    NewLoss = TankData.Tank.Row(row_no).Plates(plate_no).Track(track).DefectArr(defect).Loss + PercentageModification - PlateOffset
                                    stats.ModifyStats(row_no, plate_no, CStr(track), TankData.Tank.Row(row_no).Plates(plate_no).Track(track).DefectArr(defect).Loss, NewLoss, False)
                                    TankData.Tank.Row(row_no).Plates(plate_no).Track(track).DefectArr(defect).Loss = NewLoss
                                End If
                            End If
                        Next
                    Catch
                    End Try
                Next

                trans = 0
                Try
                    ' Transverse defects get the same delta as track defects; the outer Try keeps
                    ' a missing Transverse array from stopping the offset update below.
                    For trans = 0 To TankData.Tank.Row(row_no).Plates(plate_no).Transverse.Length - 1
                        Try
                            For defect = 0 To TankData.Tank.Row(row_no).Plates(plate_no).Transverse(trans).DefectArr.Length - 1
                                If TankData.Tank.Row(row_no).Plates(plate_no).Transverse(trans).DefectArr(defect).Distance <> 0 Then
                                    If PerfromPercentageChange(TankData.Tank.Row(row_no).Plates(plate_no).Transverse(trans).DefectArr(defect)) Then
                                        'add stats
                                        NewLoss = TankData.Tank.Row(row_no).Plates(plate_no).Transverse(trans).DefectArr(defect).Loss + PercentageModification - PlateOffset
                                        stats.ModifyStats(row_no, plate_no, CStr(trans), TankData.Tank.Row(row_no).Plates(plate_no).Transverse(trans).DefectArr(defect).Loss, NewLoss, True)
                                        TankData.Tank.Row(row_no).Plates(plate_no).Transverse(trans).DefectArr(defect).Loss = NewLoss
                                    End If
                                End If
                            Next
                        Catch
                        End Try
                    Next
                Catch
                End Try
                ' Stores the absolute value; the Prev globals and Tank.Stats aren't touched, so if
                ' PrevPercentModifyBoth is 20 and this plate is set to 30, a later whole-tank
                ' apply at 25 adds 5 and leaves this plate's offset at 35.
                Select Case SurfaceDefectsToModify
                    Case Common.SurfaceType.Both
                        TankData.Tank.Row(row_no).Plates(plate_no).PercentageOffset = PercentageModification
                    Case Common.SurfaceType.Top
                        TankData.Tank.Row(row_no).Plates(plate_no).PercentageOffsetTop = PercentageModification
                    Case Common.SurfaceType.Bottom
                        TankData.Tank.Row(row_no).Plates(plate_no).PercentageOffsetBottom = PercentageModification

                End Select

            Else
                Dim PercentageModification As Double
                ' Gap from the last whole-tank value for the chosen surface. Example:
                ' PercentModify 25 and PrevPercentModifyBoth 10 give 15, so a loss of 40 becomes
                ' 55.
                Select Case SurfaceDefectsToModify
                    Case Common.SurfaceType.Both
                        PercentageModification = Common.CommonAtt.PercentModify - Common.CommonAtt.PrevPercentModifyBoth
                    Case Common.SurfaceType.Top
                        PercentageModification = Common.CommonAtt.PercentModify - Common.CommonAtt.PrevPercentModifyTop
                    Case Common.SurfaceType.Bottom
                        PercentageModification = Common.CommonAtt.PercentModify - Common.CommonAtt.PrevPercentModifyBottom
                    Case Else
                        PercentageModification = Common.CommonAtt.PercentModify - Common.CommonAtt.PrevPercentModifyBottom

                End Select


                ' The gap, not the absolute value, goes into CurrentPercentage.
                TankData.Tank.Stats.CurrentPercentage = CInt(PercentageModification)

                For row = 0 To TankData.Tank.Row.Length - 1
                    For plate = 0 To TankData.Tank.Row(row).Plates.Length - 1
                        Try
                            ' Row and plate in the progress text are 0-based loop indexes;
                            ' DoEvents lets the label repaint while the disabled form blocks
                            ' input.
                            Label1.Text = "Please wait..." + Chr(13) + Chr(10) + "Modifying discontinuity percentage by " + TrackBar6.Value.ToString + "% on Row " + CStr(row) + ", Plate " + CStr(plate)
                            Label1.Update()
                            System.Windows.Forms.Application.DoEvents()
                            ' Each track has its own Try, so a failure stops only that track; a
                            ' failure elsewhere in the plate is caught by the per-plate Try and
                            ' the loop moves to the next plate.
                            For track = 0 To TankData.Tank.Row(row).Plates(plate).Track.Length - 1
                                Try
                                    For defect = 0 To TankData.Tank.Row(row).Plates(plate).Track(track).DefectArr.Length - 1
                                        If TankData.Tank.Row(row).Plates(plate).Track(track).DefectArr(defect).Distance <> 0 Then
                                            If PerfromPercentageChange(TankData.Tank.Row(row).Plates(plate).Track(track).DefectArr(defect)) Then
                                                'add stats
                                                NewLoss = TankData.Tank.Row(row).Plates(plate).Track(track).DefectArr(defect).Loss + PercentageModification
                                                stats.ModifyStats(row, plate, CStr(track), TankData.Tank.Row(row).Plates(plate).Track(track).DefectArr(defect).Loss, NewLoss, False)
                                                TankData.Tank.Row(row).Plates(plate).Track(track).DefectArr(defect).Loss = NewLoss
                                            End If
                                        End If
                                    Next
                                Catch
                                End Try
                            Next
                            Try
                                For trans = 0 To TankData.Tank.Row(row).Plates(plate).Transverse.Length - 1
                                    Try
                                        For defect = 0 To TankData.Tank.Row(row).Plates(plate).Transverse(trans).DefectArr.Length - 1
                                            If TankData.Tank.Row(row).Plates(plate).Transverse(trans).DefectArr(defect).Distance <> 0 Then
                                                If PerfromPercentageChange(TankData.Tank.Row(row).Plates(plate).Transverse(trans).DefectArr(defect)) Then
                                                    'add stats
                                                    NewLoss = TankData.Tank.Row(row).Plates(plate).Transverse(trans).DefectArr(defect).Loss + PercentageModification
                                                    stats.ModifyStats(row, plate, CStr(trans), TankData.Tank.Row(row).Plates(plate).Transverse(trans).DefectArr(defect).Loss, NewLoss, True)
                                                    TankData.Tank.Row(row).Plates(plate).Transverse(trans).DefectArr(defect).Loss = NewLoss
                                                End If
                                            End If
                                        Next
                                    Catch ex As Exception

                                    End Try
                                Next
                            Catch
                            End Try
                            System.Windows.Forms.Application.DoEvents()
                        Catch ex As Exception
                        End Try
                        ' Each plate's absolute offset moves by the gap, so it becomes PercentModify
                        ' unless the plate was set on its own before. GetOriginalPercentageOffset later
                        ' reads it back for the slider.
                        Try
                            ' Runs in its own Try, so a plate's offset is still moved by the gap
                            ' even when its defect loops failed partway.
                            Select Case SurfaceDefectsToModify
                                Case Common.SurfaceType.Both
                                    TankData.Tank.Row(row).Plates(plate).PercentageOffset += CInt(PercentageModification)
                                Case Common.SurfaceType.Top
                                    TankData.Tank.Row(row).Plates(plate).PercentageOffsetTop += CInt(PercentageModification)
                                Case Common.SurfaceType.Bottom
                                    TankData.Tank.Row(row).Plates(plate).PercentageOffsetBottom += CInt(PercentageModification)
                                Case Else
                                    TankData.Tank.Row(row).Plates(plate).PercentageOffset += CInt(PercentageModification)
                            End Select
                        Catch ex As Exception
                        End Try
                    Next
                Next
                ' The new value becomes the base for the next whole-tank apply on this surface;
                ' PreviousPercentage in the tank stats holds the same absolute value whatever the
                ' surface.
                Select Case SurfaceDefectsToModify
                    Case Common.SurfaceType.Both
                        Common.CommonAtt.PrevPercentModifyBoth = Common.CommonAtt.PercentModify
                        TankData.Tank.Stats.PreviousPercentage = Common.CommonAtt.PercentModify 'fill the value into headerdata for DAT export and swap back prevpercentmodify
                    Case Common.SurfaceType.Top
                        Common.CommonAtt.PrevPercentModifyTop = Common.CommonAtt.PercentModify
                        TankData.Tank.Stats.PreviousPercentage = Common.CommonAtt.PercentModify 'fill the value into headerdata for DAT export and swap back prevpercentmodify
                    Case Common.SurfaceType.Bottom
                        Common.CommonAtt.PrevPercentModifyBottom = Common.CommonAtt.PercentModify
                        TankData.Tank.Stats.PreviousPercentage = Common.CommonAtt.PercentModify 'fill the value into headerdata for DAT export and swap back prevpercentmodify
                    Case Else
                        Common.CommonAtt.PrevPercentModifyBottom = Common.CommonAtt.PercentModify
                        TankData.Tank.Stats.PreviousPercentage = Common.CommonAtt.PercentModify 'fill the value into headerdata for DAT export and swap back prevpercentmodify
                End Select
            End If

        Catch ex As Exception
        End Try

        System.GC.Collect()
        Dim FillGraphicData As New FillGraphicData
        FillGraphicData.FillControl(Forms.FormParent.PictureBox1, False, False, False)
        Dim DrawGraphicData As New DrawGraphicData
        DrawGraphicData.DrawControl(Forms.FormParent.PictureBox1, Forms.FormParent.CheckBox1.CheckState)
        Dim DrawPlate As New DrawPlate
        ' Redraws the plate open in the editor (Form1.EditRow and EditPlate), which need not be
        ' the plate picked in this dialog's combos.
        DrawPlate.DrawEditPlate(Form1.EditRow, Form1.EditPlate, Forms.FormParent.PictureBox10, Common.CommonAtt.EditPlateScale, False)
        stats = Nothing
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub Form3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The constructor has already selected row 1 and plate 1, so the slider starts at that
        ' plate's stored offset for the default surface, Both.
        TrackBar6.Value = GetOriginalPercentageOffset()

        If (TrackBar6.Value >= 0) Then
            Label1.Text = "Original Value + " + CStr(TrackBar6.Value) + " %"
        Else
            Label1.Text = "Original Value " + CStr(TrackBar6.Value) + " %"
        End If
    End Sub

    ''' <summary>
    ''' Enables only Panel1 and leaves the slider where it is; Handles CheckedChanged without
    ''' testing Checked, so this also runs when the button is unchecked.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged

        GroupBox1.Text = "Single plate modification"
        Panel1.Enabled = True
        Panel2.Enabled = False
        PlateModify = True
        AnnularModify = False
        AllAnnularModify = False
        SingleAnnularModify = False
    End Sub

    ''' <summary>
    ''' The slider shows the selected plate's stored offset, not the global Prev value the
    ''' whole-tank apply measures its gap from.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged


        GroupBox1.Text = "Entire tank modification"
        Panel1.Enabled = False
        Panel2.Enabled = False
        PlateModify = False
        AnnularModify = False
        AllAnnularModify = False
        SingleAnnularModify = False
        TrackBar6.Value = GetOriginalPercentageOffset()
        Label1.Text = "Original Value " + If(TrackBar6.Value >= 0, "+ ", "") + CStr(TrackBar6.Value) + " %"
    End Sub

    ''' <summary>
    ''' The slider starts at the last committed all-annulars value, which the annular branch
    ''' compares with PrevPercentModify_Annular.
    ''' </summary>
    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged

        Panel1.Enabled = False
        Panel2.Enabled = False
        PlateModify = False
        AnnularModify = True
        AllAnnularModify = True
        SingleAnnularModify = False
        TrackBar6.Value = Common.CommonAtt.PercentModify_Annular
        Label1.Text = "Original Value " + If(TrackBar6.Value >= 0, "+ ", "") + CStr(TrackBar6.Value) + " %"

    End Sub

    ''' <summary>
    ''' Enables Panel2 and refills the annular list; the slider keeps whatever value it had before.
    ''' </summary>
    Private Sub RadioButton4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton4.CheckedChanged

        Panel1.Enabled = False
        Panel2.Enabled = True
        PlateModify = False
        AnnularModify = True
        AllAnnularModify = False
        SingleAnnularModify = True
        FillAnnularCombo()

    End Sub


    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' StartFlag keeps this from acting during the constructor's fill; assigning a stored
        ' offset outside the slider's Minimum to Maximum range throws, and the Try leaves the
        ' slider unchanged.
        If StartFlag Then
            Try

                Dim LocalTankData As New TankData
                ' Only the slider moves; Label1 keeps its old text until the next scroll or apply.
                TrackBar6.Value = GetOriginalPercentageOffset()

            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' After start-up, picking a row lists that row's plates and selects plate 1; a failure
        ' keeps the old plate list.
        If StartFlag Then
            Try
                FillPlateCombo(Convert.ToInt32(ComboBox1.Text))
            Catch ex As Exception
            End Try
        End If
    End Sub


    Private Sub Form3_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim close_form_effects As New Close_Form_effects
        close_form_effects.close_form(Me)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            ' Text is converted to Integer implicitly; text that can't be converted throws, the
            ' last good value is restored and written back to the box, for example "abc" with 20
            ' before gives 20 again.
            LowThreshold = TextBox1.Text
            LowThreshold_Prev = LowThreshold
        Catch ex As Exception
            LowThreshold = LowThreshold_Prev
            TextBox1.Text = LowThreshold
        End Try
        Try
            HighThreshold = TextBox2.Text
            HighThreshold_Prev = HighThreshold
        Catch ex As Exception
            HighThreshold = HighThreshold_Prev
            TextBox2.Text = HighThreshold
        End Try
        Dim result As DialogResult
        ' Wording names PLATE or ANNULAR by DeleteFromPlates so the user sees which set the
        ' deletion hits before confirming.
        If DeleteFromPlates Then
            result = MsgBox("Are you sure you wish to permanently delete all PLATE discontinuitys below " + LowThreshold.ToString + "% and above " + HighThreshold.ToString + "% ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, "Delete discontinuity")
        Else
            result = MsgBox("Are you sure you wish to permanently delete all ANNULAR discontinuitys below " + LowThreshold.ToString + "% and above " + HighThreshold.ToString + "% ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, "Delete discontinuity")
        End If

        ' Any answer but Yes ends here with both thresholds already updated but no discontinuity
        ' deleted.
        If result <> DialogResult.Yes Then Exit Sub
        Dim EditDataStats As New EditDataStats
        If DeleteFromPlates Then
            ' Label6 is handed to the delete routine and then replaced with the summary text once
            ' it returns.
            EditDataStats.DeleteAllDefectsInRange(LowThreshold, HighThreshold, Label6)
            Dim EditData As New EditData
            EditData.DrawPlate()
        Else
            EditDataStats.DeleteAllDefectsInRange_ANNULAR(LowThreshold, HighThreshold, Label6)
            Dim EditData As New EditData
            EditData.FillAnnularComboEditData(False)
        End If
        Label6.Text = "Discontinuites removed below " + LowThreshold.ToString + "% and above " + HighThreshold.ToString + "%"
        System.GC.Collect()
    End Sub

    Private Sub GroupBox2_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox2.Enter

    End Sub

    Private Sub RadioButton5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton5.CheckedChanged
        ' Unlike RadioButton1 to 4, these two handlers test Checked, so only the button being
        ' checked changes DeleteFromPlates.
        If RadioButton5.Checked Then
            DeleteFromPlates = True
        End If
    End Sub

    Private Sub RadioButton6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton6.CheckedChanged
        If RadioButton6.Checked Then
            DeleteFromPlates = False
        End If
    End Sub

    ''' <summary>
    ''' Commits the slider: on Yes the value is stored and applied, on No the slider goes back to
    ''' the last committed value; the Try means any failure leaves the form's state as it was at
    ''' that moment.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click

        Try
            If MsgBox("Process may take a while, " + Chr(13) + Chr(10) + "Do you wish to commit change?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, "Percentage Modification") = MsgBoxResult.Yes Then
                If AnnularModify Then
                    ' The slider must be copied into Common.CommonAtt before the modifier runs,
                    ' because both modifier methods read PercentModify or PercentModify_Annular,
                    ' never the slider itself.
                    Common.CommonAtt.PercentModify_Annular = TrackBar6.Value
                Else
                    Common.CommonAtt.PercentModify = TrackBar6.Value
                End If
                Me.Cursor = Cursors.WaitCursor
                ' Disabling the form during the run stops clicks processed by the modifiers'
                ' DoEvents calls from starting another change.
                Me.Enabled = False
                If AnnularModify Then
                    PercentageModifier_Annulars(SurfaceDefectsToModify)
                Else
                    PercentageModifier()
                End If

                If TrackBar6.Value >= 0 Then
                    Label1.Text = "Original Value + " + CStr(TrackBar6.Value) + " %"
                Else
                    Label1.Text = "Original Value " + CStr(TrackBar6.Value) + " %"
                End If
            Else
                ' Declining puts back the last committed value, so the slider again matches the
                ' losses currently stored.
                If AnnularModify Then
                    TrackBar6.Value = Common.CommonAtt.PercentModify_Annular
                Else
                    TrackBar6.Value = Common.CommonAtt.PercentModify
                End If
                If TrackBar6.Value >= 0 Then
                    Label1.Text = "Original Value + " + CStr(TrackBar6.Value) + " %"
                Else
                    Label1.Text = "Original Value " + CStr(TrackBar6.Value) + " %"
                End If
            End If
            ' Re-enabled on both the Yes and the No path; an exception before this line would
            ' leave the form disabled.
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            System.GC.Collect()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Index 0 is Bottom, 1 Top and 2 Both; any other index, including -1 with nothing
        ' selected, falls back to Bottom.
        Select Case ComboBox4.SelectedIndex
            Case 0
                SurfaceDefectsToModify = Common.SurfaceType.Bottom
            Case 1
                SurfaceDefectsToModify = Common.SurfaceType.Top
            Case 2
                SurfaceDefectsToModify = Common.SurfaceType.Both
            Case Else
                SurfaceDefectsToModify = Common.SurfaceType.Bottom
        End Select
        ' Moving the slider to the stored offset for the new surface shows where that surface
        ' currently stands before anything is applied.
        TrackBar6.Value = GetOriginalPercentageOffset()
        If TrackBar6.Value < 0 Then
            Label1.Text = "Original Value " + CStr(TrackBar6.Value) + " %"
        Else
            Label1.Text = "Original Value + " + CStr(TrackBar6.Value) + " %"
        End If
    End Sub

    ''' <summary>
    ''' Returns the selected plate's stored offset for the current surface, which the slider shows
    ''' as the starting point.
    ''' </summary>
    Private Function GetOriginalPercentageOffset() As Integer
        Try
            Dim row As Integer = 0
            Dim plate As Integer = 0
            Try
                ' If either combo can't be converted, the indexes stay 0 and the first plate of
                ' the first row is read.
                row = Convert.ToInt32(ComboBox1.Text) - 1
                plate = Convert.ToInt32(ComboBox2.Text) - 1
            Catch ex As Exception
            End Try
            Select Case SurfaceDefectsToModify

                Case Common.SurfaceType.Both
                    Return TankData.Tank.Row(row).Plates(plate).PercentageOffset

                Case Common.SurfaceType.Top
                    Return TankData.Tank.Row(row).Plates(plate).PercentageOffsetTop

                Case Common.SurfaceType.Bottom
                    Return TankData.Tank.Row(row).Plates(plate).PercentageOffsetBottom

                Case Else
                    Return TankData.Tank.Row(row).Plates(plate).PercentageOffset
            End Select
        Catch ex As Exception
            ' Any failure, such as a row or plate index past the end of the arrays, gives 0 so the
            ' slider can still be set.
            Return 0
        End Try

    End Function

End Class
